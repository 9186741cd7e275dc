Imports UsrRegister

''' <summary>
''' The weighbridge program's part at its start, as a host of this library does it: the licence
''' check, then the CCTV licence check, stopping where either refuses.
''' </summary>
Module UsrRegisterExample
    Sub Main()
        If Not Check_License() Then
            Console.WriteLine("Check_License refused: the program stops here.")
            Return
        End If
        If Not CCTV_License_Checking_3_12("Check") Then
            Console.WriteLine("CCTV_License_Checking_3_12(""Check"") refused: the program stops here.")
            Return
        End If
        Console.WriteLine("Both licence checks passed.")
    End Sub
End Module

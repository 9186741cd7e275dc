''' <summary>
''' Returns True once today's date, formatted day first and converted back, is on or after a fixed
''' cutoff; any conversion error returns False.
''' </summary>
Public Class ClsExpire
    Public Function Expire_Check() As Boolean

        Try
            Expire_Check = False
            If CDate(Format(Now.Date, "dd/MM/yyyy")) >= CDate("31/12/2021") Then
                Expire_Check = True
            End If
        Catch ex As Exception
            Dim abc = ex
        End Try

    End Function
End Class

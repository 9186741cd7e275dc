' Lets the user choose serial-key or dongle licensing and returns the choice through the public
' iType field after OK closes the form. Choosing the dongle reveals a panel whose buttons install
' or remove the dongle driver through SoftDogSetup.dll, treating a zero return as success and
' passing any other code to Dongle_Error.
Option Strict Off
Option Explicit On
Imports System.Management
Imports System.data.sqlclient
Imports UsrRegister.clsConnection
Imports UsrRegister.clsDog

Public Class FrmLicense_Type
    ''' <summary>
    ''' Stays 0 unless OK is pressed, so a caller reading it after Cancel, Escape or the close box
    ''' gets 0.
    ''' </summary>
    Public iType As Short = 0

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            ' Set before the form closes so the caller can read it afterwards; IIf returns Object,
            ' which Option Strict Off narrows to Short.
            iType = IIf(opsSerial_Key_Licnese.Checked = True, License_Type.Serial_Key, License_Type.Dongle_Key)

            btnCancel_Click(0, System.EventArgs.Empty)
        Catch ex As Exception
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex.Message, ex.Source, BtMsgType.BtError, True)
        End Try
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex.Message, ex.Source, BtMsgType.BtError, True)
        End Try
    End Sub

    Private Sub FrmLicense_Type_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                btnCancel_Click(0, System.EventArgs.Empty)
            ElseIf e.KeyCode = Keys.Enter Then
                ' Enter moves focus to the next control rather than confirming the dialog.
                SendKeys.Send(vbTab)
            End If
        Catch ex As Exception
            Call ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex.Message, ex.Source, BtMsgType.BtError, True)
        End Try
    End Sub

    Private Sub FrmLicense_Type_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Serial key is the default; if this changes the option, CheckedChanged runs and hides the
        ' driver panel.
        opsSerial_Key_Licnese.Checked = True
    End Sub

    ''' <summary>
    ''' Wired only to the serial option but tests the dongle option, so it relies on the two options
    ''' toggling each other; the panel is shown exactly when the dongle is chosen.
    ''' </summary>
    Private Sub opsSerial_Key_Licnese_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles opsSerial_Key_Licnese.CheckedChanged
        If opsDongle_Key_Licnese.Checked = True Then
            PnlInstall_Driver.Visible = True
            PnlInstall_Driver.BringToFront()
        Else
            PnlInstall_Driver.Visible = False
        End If

    End Sub
#Region "UnBuild Control"
#Region "Libarary"
    Declare Function InstDrv Lib "SoftDogSetup.dll" Alias "InstDriver" (ByVal a As Integer) As Integer
    Declare Function UninstDrv Lib "SoftDogSetup.dll" Alias "UninstallDriver" (ByVal a As Integer) As Integer
    Declare Function GetDogDriverInfo Lib "SoftDogSetup.dll" Alias "GetDogDriverInfo" () As Long
    Declare Function DriverDialog Lib "SoftDogSetup.dll" Alias "DriverDialog" () As Object
#End Region

#Region "Install Driver"
    Private Sub btnInstall_Driver_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInstall_Driver.Click
        Try
            ' Pr stays visible through the wait and the native call and is hidden only after the
            ' result message is dismissed.
            Pr.Visible = True
            Wait(10000)

            Dim Result As Integer
            Result = InstDrv(1)

            If Result = 0 Then
                MsgBox("The driver has been installed successfully.", MsgBoxStyle.Information, sMSG_Title)
            Else
                ' CShort throws OverflowException for codes outside the Short range, which the
                ' Catch below reports with only the exception text.
                MsgBox(Dongle_Error(CShort(Result)) & vbNewLine & " The driver's installation failed. Error code: " & Str(Result), MsgBoxStyle.Critical, sMSG_Title)
            End If

            Pr.Visible = False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, sMSG_Title)
        End Try
    End Sub

    Private Sub btnUnInstall_Driver_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUnInstall_Driver.Click
        Try
            Pr.Visible = True
            Wait(10000)

            Dim Result As Integer
            ' Same flow as install: 0 means success, and any other code is described by
            ' Dongle_Error.
            Result = UninstDrv(1)

            If Result = 0 Then
                MsgBox("The driver has been uninstall successfully.", MsgBoxStyle.Information, sMSG_Title)
            Else
                MsgBox(Dongle_Error(CShort(Result)) & vbNewLine & " The driver's uninstallation failed. Error code: " & Str(Result), MsgBoxStyle.Critical, sMSG_Title)
            End If

            Pr.Visible = False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, sMSG_Title)
        End Try
    End Sub
#End Region
#End Region

End Class

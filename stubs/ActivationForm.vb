''' <summary>
''' Stand-in for the activation dialog. The activation service can't be reached here, so this form
''' always refuses: GetCommand gives no command, StartUp returns False, the dialog only says that
''' activation is not available, and intActivationState stays 0.
''' </summary>
Public Class ActivationForm
    Inherits System.Windows.Forms.Form

    Public intActivationState As Integer = 0

    Public Sub New()
        Dim lblMessage As New Label
        Dim btnOK As New Button

        lblMessage.Text = "ライセンス認証はご利用いただけません。"
        lblMessage.AutoSize = True
        lblMessage.Location = New System.Drawing.Point(12, 15)
        btnOK.Text = "OK"
        btnOK.DialogResult = DialogResult.OK
        btnOK.Location = New System.Drawing.Point(100, 45)

        Me.Text = "ライセンス認証"
        Me.ClientSize = New System.Drawing.Size(280, 80)
        Me.Controls.Add(lblMessage)
        Me.Controls.Add(btnOK)
        Me.AcceptButton = btnOK
    End Sub

    Public Function GetCommand() As Integer
        Return 0
    End Function

    Public Function StartUp(ByVal strProductKey As String, ByVal intUpDateMode As Integer) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' The About box: the program's title and version, and a button that closes it.
''' </summary>
Public Class frmAbout
    Inherits Form

    ''' <summary>
    ''' Setting DialogResult.OK lets this button close the dialog when clicked, so it needs no Click
    ''' handler.
    ''' </summary>
    Private WithEvents btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
    Private lblInfo As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}

    Public Sub New()
        Text = "About " & My.Application.Info.Title
        lblInfo.Text = My.Application.Info.Title & Environment.NewLine & "Version " & My.Application.Info.Version.ToString
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(300, 120)
        AcceptButton = btnOK
        ' Added before btnOK: docking lays out the last-added control first, so the button takes
        ' the bottom strip and the label fills the rest.
        Controls.Add(lblInfo)
        Controls.Add(btnOK)
    End Sub
End Class

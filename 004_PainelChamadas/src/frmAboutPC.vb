' Fills an About dialog on load with the Chromium, CEF and CefSharp versions, the process bitness
' and the application version, and centers itself on its parent once shown.
Imports CefSharp
Public Class frmAboutPC
    Private Sub frmAboutPC_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Bitness comes from the running process, not the OS, so a 32-bit build on 64-bit Windows
        ' shows x86.
        Dim architecture As String = IIf(Environment.Is64BitProcess, "x64", "x86")

        Dim text As String() = {
                    String.Format("Chromium: {0}", Cef.ChromiumVersion),
                    String.Format("CEF: {0}", Cef.CefVersion),
                    String.Format("CefSharp: {0}", Cef.CefSharpVersion),
                    String.Format("Environment: {0}", architecture)
                }

        ' Each entry goes on its own line of the label.
        lbOutrasInfos.Text = String.Join(Environment.NewLine, text)

        lbVersao.Text = ClasseVersao.getVersaoPainelChamadas()
    End Sub

    Private Sub btFechar_Click(sender As Object, e As EventArgs) Handles btFechar.Click
        Me.Close()
    End Sub

    Private Sub frmAboutPC_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CenterToParent()
    End Sub
End Class

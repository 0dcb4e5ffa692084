' Reads the command line to pick the recorder window or the player window and to set the
' background colour and the embedded and reduced window flags. It then runs the chosen form as the
' application's message loop.
Imports System
Imports System.Linq

Module Module1

    Private Enum enumModo
        eModoGravador
        eModoPlayer
    End Enum

    Public CorFundo As Color
    Public _mp3FinalPath As String
    Private Modo As enumModo
    Public janelaEmbutida As Boolean = False
    Public janelaReduzida As Boolean = False

    <STAThread>
    Public Sub Main()

        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        CorFundo = SystemColors.Control
        Modo = enumModo.eModoGravador

        If (Environment.GetCommandLineArgs.Count > 1) Then

            ' The first argument is kept as the final MP3 path unless it is /PLAY. In that case
            ' the path is cleared and player mode is chosen.
            _mp3FinalPath = Environment.GetCommandLineArgs(1)

            If (_mp3FinalPath.ToUpper = "/PLAY") Then
                _mp3FinalPath = ""
                Modo = enumModo.eModoPlayer
            End If

            If (Environment.GetCommandLineArgs.Count > 2) Then
                Dim sArg As String
                For n = 2 To (Environment.GetCommandLineArgs.Count - 1)
                    ' Options are upper-cased, so matching ignores case. Unrecognised options are
                    ' silently skipped.
                    sArg = Environment.GetCommandLineArgs(n).ToUpper

                    Select Case True
                        Case sArg = "/EMBUTIR"
                            janelaEmbutida = True
                        Case sArg Like "/COR:*"
                            ' Skips "/COR:" and parses a decimal OLE colour, e.g. "/cor:255" gives
                            ' red. Non-numeric text throws.
                            CorFundo = ColorTranslator.FromOle(Integer.Parse(sArg.Substring(5)))
                        Case sArg = "/REDUZIR"
                            janelaReduzida = True
                        Case sArg = "/PLAY"
                            Modo = enumModo.eModoPlayer
                    End Select
                Next
            End If

        End If

        Select Case (Modo)
            Case enumModo.eModoGravador
                Application.Run(New Form1())
            Case Else
                Application.Run(New frmPlay)
        End Select
    End Sub

End Module

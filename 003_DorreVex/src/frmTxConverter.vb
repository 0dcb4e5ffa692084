' Converts document text through an embedded text control. SetValorRTF loads RTF into the control,
' and GetValorFromTX saves that content in a chosen format and returns it as bytes. Both methods
' work on the same TxConversor, so content must be loaded before output is requested. Each save
' also writes a timestamped file under the system TEMP folder; only HTML output is read back from
' that file.
Imports AxTx4oleLib
Public Class frmTxConverter
    ''' <summary>
    ''' Values count up from 1, so eHTML is 4, eRTF is 5, eTxTextUnicode is 7 and eXML is 10, while
    ''' eWord is set to 13. These numbers go straight to the control as format codes.
    ''' </summary>
    Public Enum EnumTipoTexto
        eAnsiText = 1
        eTxTextANSI
        eTxTextFormattedANSI
        eHTML
        eRTF
        eUnicodeText
        eTxTextUnicode
        eTxTextFormattedUnicode
        eWord97_2003
        eXML
        eCSS
        eWord = 13
    End Enum
    Public WithEvents TxConversor As AxTXTextControl
    Private DiretorioTemp As String = Principal.DiretorioSistema & "\TEMP\"

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        TxConversor = TxTextControl1


    End Sub
    Sub SetValorRTF(ByVal Texto As String)
        Try
            ' Clearing the control before inserting makes the new RTF replace earlier content
            ' instead of joining it.
            TxConversor.Text = ""
            TxConversor.RTFSelText = ""
            TxConversor.RTFSelText = Texto
        Catch ex As Exception
            ' The rethrow keeps the original text and stack in the message but loses the original
            ' exception type.
            Throw New Exception(ex.ToString)
        End Try

    End Sub
    Public Function GetValorFromTX(ByVal TipoTextoSaida As EnumTipoTexto) As Byte()
        ' The timestamp is to the second, so two calls within one second build the same file name.
        Dim Arquivo As String = DiretorioTemp & "laudo_" & Now.ToString("yyyyMMddHHmmss")
        TxConversor.ImageSaveMode = 1
        TxConversor.set_LoadSaveAttribute(25, 1)
        Try
            Select Case TipoTextoSaida
                Case EnumTipoTexto.eAnsiText
                    Arquivo &= ".txt"
                    TxConversor.Save(Arquivo, 0, EnumTipoTexto.eAnsiText, False)
                    Return TxConversor.SaveToMemory(EnumTipoTexto.eAnsiText, True)
                Case EnumTipoTexto.eHTML
                    Arquivo &= ".html"
                    TxConversor.Save(Arquivo, 0, EnumTipoTexto.eHTML)
                    Return GetTextoFromFile(Arquivo)
                Case EnumTipoTexto.eRTF
                    Arquivo &= ".rtf"
                    TxConversor.Save(Arquivo, 0, EnumTipoTexto.eRTF)
                    Return TxConversor.SaveToMemory(EnumTipoTexto.eRTF, True)
                Case EnumTipoTexto.eXML
                    Arquivo &= ".xml"
                    TxConversor.Save(Arquivo, 0, 4, 1)
                    Return TxConversor.SaveToMemory(EnumTipoTexto.eXML, True)
                Case EnumTipoTexto.eTxTextUnicode
                    Arquivo &= ".txt"
                    TxConversor.Save(Arquivo, 0, 7)
                    Return TxConversor.SaveToMemory(EnumTipoTexto.eTxTextUnicode, True)
                ' Any other format, such as eCSS or eWord, falls back to HTML output.
                Case Else
                    Arquivo &= ".html"
                    TxConversor.Save(Arquivo, 0, EnumTipoTexto.eHTML)
                    Return GetTextoFromFile(Arquivo)
            End Select
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        End Try
    End Function

    Private Function GetTextoFromFile(ByVal arquivo As String) As Byte()
        Try


            ' A missing file gives the bytes of a message rather than an exception, so callers get
            ' text either way.
            If IO.File.Exists(arquivo) Then
                Dim str As String = IO.File.ReadAllText(arquivo)
                IO.File.Delete(arquivo)
                Return System.Text.UTF8Encoding.UTF8.GetBytes(str)
            Else
                Return System.Text.UTF8Encoding.UTF8.GetBytes("Arquivo: '" & arquivo & "' não encontrado")
            End If
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        End Try
       
    End Function
End Class

Imports System.IO

Namespace Global.DoctorsOffice.Data
''' <summary>
''' Names of the health insurers (operadoras) by their ANS registry number. The list is the ANS
''' public operators file (Relatorio_cadop.csv: ";"-separated, quoted, a header line, then
''' Registro_ANS;CNPJ;Razao_Social;Nome_Fantasia;...), read once from ArquivoOperadoras (again when it
''' names another file).
''' getNomeByCod gives "Razao_Social|Nome_Fantasia", or "" for a number not in the list.
''' </summary>
Public Module dbConvenioANS
    Public ArquivoOperadoras As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Relatorio_cadop.csv")
    Private m_Operadoras As Dictionary(Of Integer, String)
    Private m_ArquivoLido As String

    Public Function getNomeByCod(ByVal codAns As Integer) As String
        If m_Operadoras Is Nothing OrElse m_ArquivoLido <> ArquivoOperadoras Then
            m_Operadoras = New Dictionary(Of Integer, String)
            m_ArquivoLido = ArquivoOperadoras
            If File.Exists(ArquivoOperadoras) Then
                Dim Campos() As String
                Dim Codigo As Integer
                For Each Linha As String In File.ReadAllLines(ArquivoOperadoras, Text.Encoding.Default)
                    Campos = Linha.Replace("""", "").Split(";"c)
                    If Campos.Length >= 4 AndAlso Integer.TryParse(Campos(0), Codigo) Then
                        m_Operadoras(Codigo) = Campos(2).Trim & "|" & Campos(3).Trim
                    End If
                Next
            End If
        End If
        If m_Operadoras.ContainsKey(codAns) Then Return m_Operadoras(codAns)
        Return ""
    End Function
End Module
End Namespace

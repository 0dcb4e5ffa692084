Imports System.Globalization
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Small generic helpers of the handlers: text for SMS/WhatsApp and SQL, phone numbers, CPF,
''' hashes, tag lists. Serial-number formatting and the digits of a string are 006's utilGeral.
''' </summary>
Public Module utilGenerics

    ''' <summary>Text without accents (e.g. "João" gives "Joao"), for SMS and WhatsApp messages.</summary>
    Public Function getStringNormalizada(ByVal Texto As String) As String
        Dim sb As New StringBuilder
        For Each c As Char In Texto.Normalize(NormalizationForm.FormD)
            If CharUnicodeInfo.GetUnicodeCategory(c) <> UnicodeCategory.NonSpacingMark Then sb.Append(c)
        Next
        Return sb.ToString.Normalize(NormalizationForm.FormC)
    End Function

    ''' <summary>Removes the apostrophes that would break the SQL text the value goes into.</summary>
    Public Function LimpaStringParaSQL(ByVal Texto As String) As String
        Return Replace(Texto, "'", "")
    End Function

    Public Function getNumerosFromString(ByVal Texto As String) As String
        Return DoctorsOffice.Util.Utils.utilGeral.getSomenteNumerosFromString(Texto)
    End Function

    Public Function FormataNumeroDeSerie(ByVal ns As String) As String
        Return DoctorsOffice.Util.Utils.utilGeral.FormataNumeroDeSerie(ns)
    End Function

    ''' <summary>CPF with its two mod-11 check digits right; punctuation is ignored.</summary>
    Public Function ValidaCPF(ByVal CPF As String) As Boolean
        Dim n As String = getNumerosFromString(CPF)
        If n.Length <> 11 OrElse n = New String(n(0), 11) Then Return False
        For dv As Integer = 9 To 10
            Dim soma As Integer = 0
            For i As Integer = 0 To dv - 1
                soma += Val(n(i)) * (dv + 1 - i)
            Next
            Dim resto As Integer = (soma * 10) Mod 11
            If resto = 10 Then resto = 0
            If resto <> Val(n(dv)) Then Return False
        Next
        Return True
    End Function

    ''' <summary>The clinic's area code (DDD), from DOCTORS.INI [Empresa] DDD; "" when not set.</summary>
    Public Function getDDDPadrao() As String
        Return getNumerosFromString(INIRead(Principal.DiretorioSistema & "\DOCTORS.INI", "Empresa", "DDD", ""))
    End Function

    ''' <summary>
    ''' A mobile number as DDD + 9 digits: punctuation and the "55" country code or a leading 0 are
    ''' dropped, the nono dígito is added to an 8-digit number and DDDPadrao to one without DDD.
    ''' Anything else comes back as its digits.
    ''' </summary>
    Public Function AjustaTelefoneCelular(ByVal Telefone As String, ByVal DDDPadrao As String) As String
        Dim fone As String = getNumerosFromString(Telefone)
        If fone.Length = 13 AndAlso fone.StartsWith("55") Then fone = fone.Substring(2)
        If fone.Length = 12 AndAlso fone.StartsWith("0") Then fone = fone.Substring(1)
        If fone.Length = 11 AndAlso fone.StartsWith("0") Then fone = fone.Substring(1)
        Select Case fone.Length
            Case 8 : fone = DDDPadrao & "9" & fone
            Case 9 : fone = DDDPadrao & fone
            Case 10 : fone = fone.Substring(0, 2) & "9" & fone.Substring(2)
        End Select
        Return fone
    End Function

    ''' <summary>True when the number, adjusted, is DDD + a 9-digit mobile starting with 9.</summary>
    Public Function IsFoneCelularValido(ByVal Telefone As String) As Boolean
        Dim fone As String = AjustaTelefoneCelular(Telefone, "")
        Return fone.Length = 11 AndAlso fone(2) = "9"c
    End Function

    Public Function isCollection(ByVal Var As Object) As Boolean
        Return Var Is Nothing OrElse TypeOf Var Is ICollection OrElse TypeOf Var Is Collection
    End Function

    ''' <summary>MD5 of the UTF-8 text as 32 lower-case hex digits.</summary>
    Public Function getHashMD5FromString(ByVal Texto As String) As String
        Dim sb As New StringBuilder
        Using md5 As MD5 = MD5.Create()
            For Each b As Byte In md5.ComputeHash(Encoding.UTF8.GetBytes(Texto))
                sb.Append(b.ToString("x2"))
            Next
        End Using
        Return sb.ToString
    End Function

    ''' <summary>Texto without the Caracter it ends with, repeated: ("C:\A\\", "\") gives "C:\A".</summary>
    Public Function RTrimChar(ByVal Texto As String, ByVal Caracter As Char) As String
        Return Texto.TrimEnd(Caracter)
    End Function

    ''' <summary>A new GUID as text with braces, 38 characters, as the GUID fields hold it.</summary>
    Public Function GetGUID() As String
        Return Guid.NewGuid.ToString("B").ToUpper
    End Function

    ''' <summary>
    ''' Splits Texto at Separador into a new Collection of trimmed items; empty items are kept only
    ''' when IncluiVazios is True.
    ''' </summary>
    Public Sub TransformaStringEmColecao(ByVal Texto As String, ByRef Colecao As Collection, ByVal IncluiVazios As Boolean, ByVal Separador As String)
        Colecao = New Collection
        For Each item As String In Split(Texto, Separador)
            If IncluiVazios OrElse item.Trim <> "" Then Colecao.Add(item.Trim)
        Next
    End Sub

End Module

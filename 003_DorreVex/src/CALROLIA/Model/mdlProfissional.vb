Namespace CALROLIA.Model
    ''' <summary>
    ''' Holds one professional's registration and address data. It can be built empty, from a
    ''' DataRow, from another instance, or from a ClasseORMProfissionais record. None of the
    ''' constructors set Especialidade or Foto, so they stay Nothing until assigned.
    ''' </summary>
    Public Class mdlProfissional
        Inherits mdlBase
        Implements ImdlDoctors(Of mdlProfissional)

        Public Property CodProfissional As Integer
        Public Property Abreviatura As String
        Public Property NomeProfissional As String
        Public Property CRM As String
        Public Property CPF As String
        Public Property FuncaoPrincipal As String
        Public Property TipoPessoa As String
        Public Property Usuario As String
        Public Property Ativo As String
        Public Property CBOS As Integer
        Public Property Endereco As String
        Public Property CBOSv2X As String
        Public Property Municipio As String
        Public Property UF As String
        Public Property IBGE As Integer
        Public Property CEP As Integer
        Public Property CNES As Integer
        Public Property TipoLogradouro As Short
        Public Property UFCRM As String
        Public Property SiglaConselho As String
        Public Property CodMedico As Short
        Public Property Status As String
        Public Property CodGrupo As Short
        Public Property Filler As String
        Public Property Especialidade As String
        Public Property Foto As String

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Reads each column by name, so a row that lacks any of these columns makes the indexer
        ''' throw and no object is produced. Text fields are trimmed, and a DBNull cell becomes an
        ''' empty string through ToString.
        ''' </summary>
        Public Sub New(r As DataRow)
            MyBase.New()

            ' These out-parameters are shared by every numeric parse below. IIf evaluates its
            ' arguments left to right, so TryParse has already written the value before the same
            ' call reads it.
            Dim shtValue As Short
            Dim iValue As Integer

            ' Empty, DBNull or non-numeric text yields 0 rather than an exception, so a parsed 0
            ' cannot be told apart from a stored 0.
            CodProfissional = IIf(Integer.TryParse(r("CodProfissional").ToString.Trim, iValue), iValue, 0)
            Abreviatura = r("Abreviatura").ToString.Trim
            NomeProfissional = r("NomeProfissional").ToString.Trim
            CRM = r("CRM").ToString.Trim
            CPF = r("CPF").ToString.Trim
            FuncaoPrincipal = r("FuncaoPrincipal").ToString.Trim
            TipoPessoa = r("TipoPessoa").ToString.Trim
            Usuario = r("Usuario").ToString.Trim
            Ativo = r("Ativo").ToString.Trim
            CBOS = IIf(Integer.TryParse(r("CBOS").ToString.Trim(), iValue), iValue, 0)

            Endereco = r("Endereco").ToString.Trim
            ' The column is looked up as "CBOSv2x". DataRow name lookup falls back to a
            ' case-insensitive match, so a column named "CBOSv2X" also resolves.
            CBOSv2X = r("CBOSv2x").ToString.Trim
            Municipio = r("Municipio").ToString.Trim
            UF = r("UF").ToString.Trim
            IBGE = IIf(Integer.TryParse(r("IBGE").ToString.Trim, iValue), iValue, 0)
            ' A CEP of "01310-100" fails on the hyphen and becomes 0. "01310100" becomes 1310100,
            ' losing its leading zero.
            CEP = IIf(Integer.TryParse(r("CEP").ToString.Trim, iValue), iValue, 0)
            CNES = IIf(Integer.TryParse(r("CNES").ToString.Trim, iValue), iValue, 0)
            ' Text outside the Short range, above 32767 or below -32768, fails TryParse and
            ' becomes 0, like any non-numeric text.
            TipoLogradouro = IIf(Short.TryParse(r("TipoLogradouro").ToString.Trim, shtValue), shtValue, 0)
            UFCRM = r("UFCRM").ToString.Trim
            SiglaConselho = r("SiglaConselho").ToString.Trim
            CodMedico = IIf(Short.TryParse(r("CodMedico").ToString.Trim, shtValue), shtValue, 0)

            Status = r("Status").ToString.Trim
            CodGrupo = IIf(Short.TryParse(r("CodGrupo").ToString.Trim, shtValue), shtValue, 0)
            Filler = r("Filler").ToString.Trim
        End Sub

        ''' <summary>
        ''' Copies the same fields the DataRow constructor fills, one by one. obj must not be
        ''' Nothing, and Especialidade and Foto are not carried over.
        ''' </summary>
        Public Sub New(obj As mdlProfissional)
            MyBase.New()

            Me.CodProfissional = obj.CodProfissional
            Me.Abreviatura = obj.Abreviatura
            Me.NomeProfissional = obj.NomeProfissional
            Me.CRM = obj.CRM
            Me.CPF = obj.CPF
            Me.FuncaoPrincipal = obj.FuncaoPrincipal
            Me.TipoPessoa = obj.TipoPessoa
            Me.Usuario = obj.Usuario
            Me.Ativo = obj.Ativo
            Me.CBOS = obj.CBOS

            Me.Endereco = obj.Endereco
            Me.CBOSv2X = obj.CBOSv2X
            Me.Municipio = obj.Municipio
            Me.UF = obj.UF
            Me.IBGE = obj.IBGE
            Me.CEP = obj.CEP
            Me.CNES = obj.CNES
            Me.TipoLogradouro = obj.TipoLogradouro
            Me.UFCRM = obj.UFCRM
            Me.SiglaConselho = obj.SiglaConselho
            Me.CodMedico = obj.CodMedico

            Me.Status = obj.Status
            Me.CodGrupo = obj.CodGrupo
            Me.Filler = obj.Filler
        End Sub

        ''' <summary>
        ''' From the professional's table record; CBOS_NOVO is CBOSv2X here.
        ''' </summary>
        Public Sub New(obj As DoctorsOffice.Util.Orms.ClasseORMProfissionais)
            MyBase.New()

            ' Uses the same field set as the copy constructor, and Especialidade and Foto again
            ' stay unset.
            Me.CodProfissional = obj.CodProfissional
            Me.Abreviatura = obj.Abreviatura
            Me.NomeProfissional = obj.NomeProfissional
            Me.CRM = obj.CRM
            Me.CPF = obj.CPF
            Me.FuncaoPrincipal = obj.FuncaoPrincipal
            Me.TipoPessoa = obj.TipoPessoa
            Me.Usuario = obj.Usuario
            Me.Ativo = obj.Ativo
            Me.CBOS = obj.CBOS

            Me.Endereco = obj.Endereco
            Me.CBOSv2X = obj.CBOS_NOVO
            Me.Municipio = obj.Municipio
            Me.UF = obj.UF
            Me.IBGE = obj.IBGE
            Me.CEP = obj.CEP
            Me.CNES = obj.CNES
            Me.TipoLogradouro = obj.TipoLogradouro
            Me.UFCRM = obj.UFCRM
            Me.SiglaConselho = obj.SiglaConselho
            Me.CodMedico = obj.CodMedico

            Me.Status = obj.Status
            Me.CodGrupo = obj.CodGrupo
            Me.Filler = obj.Filler
        End Sub

        ''' <summary>
        ''' The specialty named by a CBO code, from the CBO list.
        ''' </summary>
        Public Function obtemEspecialidade(ByVal CBOS As Integer) As String
            ' Describes the code passed in, not this object's CBOS property, because the parameter
            ' hides it. It also leaves Especialidade unchanged, so pass Me.CBOS to describe this
            ' professional.
            Return DoctorsOffice.Util.utilCBO.getDescricaoCBOByCod(CBOS)
        End Function

        ''' <summary>
        ''' Uses no state of the instance it is called on, so even one made with New() can convert a
        ''' table. Rows go through the DataRow constructor in table order. An empty table gives an
        ''' empty list, and a row with a missing column throws and abandons the whole list.
        ''' </summary>
        Public Function ConverteDataTableToList(dt As DataTable) As List(Of mdlProfissional) Implements ImdlDoctors(Of mdlProfissional).ConverteDataTableToList
            Dim p As mdlProfissional
            Dim pl As New List(Of mdlProfissional)

            For Each r As DataRow In dt.Rows
                p = New mdlProfissional(r)
                pl.Add(p)
            Next

            Return pl
        End Function

        ''' <summary>
        ''' Builds a one-line address: the street-type prefix, the pipe-separated parts of Endereco
        ''' joined with ", ", then the city, "-", the upper-cased UF and " CEP: ". For example,
        ''' TipoLogradouro 81 with Endereco "Paulista|1000||Sala 5", Municipio "São Paulo", UF "sp"
        ''' and CEP 1310100 gives "R. Paulista, 1000, Sala 5, São Paulo-SP CEP: 1310100".
        ''' </summary>
        Public Function getEnderecoCompleto() As String
            Dim strEnderecoTemp() As String
            Dim strEnderecoCompleto As String = ""
            Dim strEnderecoCompleto2 As String = ""

            strEnderecoCompleto = ""
            ' An Endereco of Nothing makes Split throw here, outside every Try, so the caller
            ' receives the exception. Text with no pipe gives a single part.
            strEnderecoTemp = Me.Endereco.Split("|")

            strEnderecoCompleto2 = TipoLogradouroDescricao()

            Try
                ' With TipoLogradouro 0 the prefix is empty, so the result starts with one space.
                strEnderecoCompleto = strEnderecoCompleto2 & " " & strEnderecoTemp(0).Trim
            Catch ex As Exception

            End Try

            ' Parts 1 to 3 are optional. A missing index throws IndexOutOfRangeException, which
            ' the empty Catch swallows, and blank parts are skipped, so "Paulista|1000" yields
            ' "Paulista, 1000". Parts after index 3 are never read.
            Try
                If Not strEnderecoTemp(1).Trim.Length = 0 Then
                    strEnderecoCompleto = strEnderecoCompleto & ", " & strEnderecoTemp(1).Trim
                End If
            Catch ex As Exception

            End Try

            Try
                If Not strEnderecoTemp(2).Trim.Length = 0 Then
                    strEnderecoCompleto = strEnderecoCompleto & ", " & strEnderecoTemp(2).Trim
                End If
            Catch ex As Exception

            End Try

            Try
                If Not strEnderecoTemp(3).Trim.Length = 0 Then
                    strEnderecoCompleto = strEnderecoCompleto & ", " & strEnderecoTemp(3).Trim
                End If
            Catch ex As Exception

            End Try

            Try
                ' Both checks share one Try, so a Municipio of Nothing throws before UF is tested,
                ' and neither is appended.
                If Me.Municipio.Length > 0 Then
                    strEnderecoCompleto = strEnderecoCompleto & ", " & Me.Municipio.Trim
                End If
                If Me.UF.Length > 0 Then
                    strEnderecoCompleto = strEnderecoCompleto & "-" & Me.UF.Trim.ToUpper
                End If
            Catch ex As Exception

            End Try

            Try
                ' CEP is an Integer, so 0 is treated as absent and omitted.
                If Me.CEP > 0 Then
                    strEnderecoCompleto = strEnderecoCompleto & " CEP: " & Me.CEP.ToString
                End If
            Catch ex As Exception

            End Try

            Return strEnderecoCompleto
        End Function

        ''' <summary>
        ''' Maps a street-type code to its abbreviated or full name. An argument of 0 means use this
        ''' object's TipoLogradouro, so Case 0 is reached only when that stored value is 0. For
        ''' example, (8, False) returns "Avenida", and (8) returns "Av.".
        ''' </summary>
        Public Function TipoLogradouroDescricao(Optional ByVal codLogradouro As Integer = 0, Optional Abreviado As Boolean = True) As String
            Dim strDescLogradouro As String = ""

            If codLogradouro = 0 Then
                codLogradouro = Me.TipoLogradouro
            End If

            Select Case codLogradouro
                Case 0
                    'Não Informado
                    Return ""
                Case 81
                    'RUA
                    strDescLogradouro = IIf(Abreviado, "R.", "Rua")
                Case 8
                    'AVENIDA
                    strDescLogradouro = IIf(Abreviado, "Av.", "Avenida")
                Case 65
                    'PRAÇA
                    strDescLogradouro = IIf(Abreviado, "Pça.", "Praça")
                Case 4
                    'ALAMEDA
                    strDescLogradouro = IIf(Abreviado, "Al.", "Alameda")
                Case 9
                    'BALNEÁRIO
                    strDescLogradouro = IIf(Abreviado, "Bal.", "Balneário")
                Case 100
                    'TRAVESSA
                    strDescLogradouro = IIf(Abreviado, "Tv.", "Travessa")
                Case 77
                    'QUADRA
                    strDescLogradouro = IIf(Abreviado, "Qd.", "Quadra")
                Case 90
                    'RODOVIA
                    strDescLogradouro = IIf(Abreviado, "Rod.", "Rodovia")
                Case 652
                    'ENTRE QUADRA
                    strDescLogradouro = IIf(Abreviado, "Eq.", "Entre-Quadra")
                Case 12
                    'BLOCO
                    strDescLogradouro = IIf(Abreviado, "Bl.", "Bloco")
                Case 20
                    'CONJUNTO
                    strDescLogradouro = IIf(Abreviado, "Cj.", "Conjunto")
                ' An unlisted code gives an empty prefix rather than an error.
                Case Else
                    strDescLogradouro = ""
            End Select

            Return strDescLogradouro
        End Function

    End Class

End Namespace

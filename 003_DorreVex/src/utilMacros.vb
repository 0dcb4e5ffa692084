' Fills @-prefixed placeholders in text with values from several sources: the user's INI files,
' the company section of Doctors.ini, one patient's record and its info record, and appointment
' data. A constructor or InicializarDados opens the patient, info and convenio tables through
' ClasseDataAccess and loads the records for a patient code. SubstituiMacrosComuns then uses those
' records, after SubstituiMacrosGerais has handled the date, time, directory and company macros.
' ResolverMacrosNovasAgendamento works from a passed appointment model or DataRow instead, and
' reads the convenio list only when a convenio name is needed. Replacement is plain substring
' matching that ignores case, so a macro that is a prefix of another must be replaced after the
' longer one.
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Orms
Imports DoctorsOffice.Util.Geral
Imports ZenleTro.UString
Imports PribeVio
Imports DorreVex.CALROLIA.Model

Public Class utilMacros

    ''' <summary>
    ''' Copied from Principal.DiretorioSistema when the instance is created; it is the folder
    ''' holding Doctors.ini and the per-user and per-agenda INI files read below.
    ''' </summary>
    Private DiretorioSistema As String = Principal.DiretorioSistema
    Private DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"

    Private usuario As String = ""
    Private codigoPaciente As Integer = 0
    ''' <summary>
    ''' Working buffer of SubstituiMacrosComuns; SubstituiMacrosGerais receives it ByRef through a
    ''' parameter of the same name, which hides this field inside that method.
    ''' </summary>
    Private txt As String = ""
    ''' <summary>
    ''' Declared WithEvents so the CreateNewObject handlers below are wired to whichever instance
    ''' AbreArquivos assigns.
    ''' </summary>
    Private WithEvents dbPaciente As ClasseDataAccess
    Private WithEvents dbGuia As ClasseDataAccess
    Private WithEvents dbConvenio As ClasseDataAccess

    Private ormPaciente As ClasseORMPacientes
    Private ormGuia As ClasseORMInfoPaciente
    Private ormConvenio As ClasseORMConvenios

    ''' <summary>
    ''' Convenio records, loaded on first use by GetConvenios and kept for the life of the instance.
    ''' </summary>
    Private colConvenios As Collection
    ''' <summary>
    ''' Set only by InicializarDados and FinalizaTabelas; the parameterized constructor opens the
    ''' tables without setting it.
    ''' </summary>
    Private tabelasAbertas As Boolean


    Public Sub New(ByVal user As String, ByVal CodPaciente As Integer)
        usuario = user
        codigoPaciente = CodPaciente


        ' When any table fails to open, neither record is loaded, so SubstituiMacrosComuns later
        ' returns its input unchanged.
        If AbreArquivos() Then
            Call GetPaciente()
            Call GetInfoPaciente()
        End If
    End Sub

    ''' <summary>
    ''' Each of these handlers answers its table's CreateNewObject event by handing back, through
    ''' the ByRef argument, a new ORM object of the type matching the table it was opened on.
    ''' </summary>
    Private Sub dbPaciente_CreateNewObject(ByRef obj As Object) Handles dbPaciente.CreateNewObject
        obj = New ClasseORMPacientes
    End Sub


    Private Sub dbGuia_CreateNewObject(ByRef obj As Object) Handles dbGuia.CreateNewObject
        obj = New ClasseORMInfoPaciente
    End Sub

    Private Sub dbConvenio_CreateNewObject(ByRef obj As Object) Handles dbConvenio.CreateNewObject
        obj = New ClasseORMConvenios
    End Sub

    Private Function AbreArquivos() As Boolean
        dbPaciente = New ClasseDataAccess
        ' DataBasePath is assigned through the class rather than the instance, and it is assigned
        ' again before every Init, so each table opens with the public data folder as its path.
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        ' A failed Init returns False at once and leaves the later tables unopened; the position
        ' option is set only on the patient and info tables.
        If Not dbPaciente.Init(TabelasDoctors.enumTabelasDoctors.FAFI, ClasseDataAccess.enumDataBaseType.Btrieve, Nothing) Then
            Return False
        Else
            dbPaciente.AlwaysGetBtrievePosition = True
        End If

        dbGuia = New ClasseDataAccess
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        If Not dbGuia.Init(TabelasDoctors.enumTabelasDoctors.PROVINFO, ClasseDataAccess.enumDataBaseType.Btrieve, Nothing) Then
            Return False
        Else
            dbGuia.AlwaysGetBtrievePosition = True
        End If

        dbConvenio = New ClasseDataAccess
        ClasseDataAccess.DataBasePath = DiretorioDadosPublico
        If Not dbConvenio.Init(TabelasDoctors.enumTabelasDoctors.CONVENIOS, ClasseDataAccess.enumDataBaseType.Btrieve, Nothing) Then
            Return False
        End If

        Return True
    End Function

    ' carrega os dados do paciente
    Private Sub GetPaciente()
        ' Code 0 means no patient: the record stays Nothing, which makes SubstituiMacrosComuns
        ' skip all work. GetById's result is not checked, so ormPaciente is non-Nothing whatever
        ' GetById returns.
        If codigoPaciente <> 0 Then
            ormPaciente = New ClasseORMPacientes
            dbPaciente.GetById(ormPaciente, codigoPaciente)
        End If
    End Sub

    Private Sub GetInfoPaciente()
        ' Same rule as GetPaciente, with the same patient code used as the key into the info
        ' table.
        If codigoPaciente <> 0 Then
            ormGuia = New ClasseORMInfoPaciente
            dbGuia.GetById(ormGuia, codigoPaciente)
        End If
    End Sub

    ' carrega lista de convenios
    Private Sub GetConvenios()
        ' Loads the whole convenio table once, and dbConvenio must already be opened by
        ' AbreArquivos. The collection is created before GetAll, so it stays non-Nothing even when
        ' GetAll returns False, and no reload is tried.
        If colConvenios Is Nothing Then
            colConvenios = New Collection
            If Not dbConvenio.GetAll(colConvenios, -1) Then
            End If
        End If
    End Sub

    ''' <summary>
    ''' Linear scan of the cached list that returns the name of the first record with that code;
    ''' with no match the function ends without Return and yields Nothing.
    ''' </summary>
    Private Function GetNomeConvenio(ByVal codConvenio As Short) As String
        If colConvenios Is Nothing Then Call GetConvenios()
        If colConvenios IsNot Nothing Then
            For Each ormConvenios As ClasseORMConvenios In colConvenios
                If ormConvenios.CodConvenio = codConvenio Then
                    Return ormConvenios.NomeConvenio
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Parses with the current culture but formats the weekday with pt-BR names, so the result is a
    ''' Portuguese day name such as segunda-feira on any machine. Text that does not parse is
    ''' written to the console and Nothing is returned; other exception types are not caught.
    ''' </summary>
    Private Function GetDayOfWeek(ByVal data As String) As Object
        Dim dataFormatada = data

        Try
            Dim value As DateTime = DateTime.Parse(dataFormatada, System.Globalization.CultureInfo.CurrentCulture)
            Dim dtfi As System.Globalization.DateTimeFormatInfo = New System.Globalization.CultureInfo("pt-BR").DateTimeFormat
            Return value.ToString("dddd", dtfi)
        Catch e As FormatException
            Console.WriteLine("Unable to convert {0} to a date.", dataFormatada)
        End Try

    End Function

    ''' <summary>
    ''' Returns the Pos-th field (1-based) of VStr split on Separador, which may be several
    ''' characters long. Example: "a, b ,c" with "," and Pos 2 finds the first comma at 2, moves Ini
    ''' to 3, finds the next comma at 6 and returns Mid(3,3) trimmed, "b".
    ''' </summary>
    Public Shared Function ObtemCamposSeparador(ByVal VStr As String, ByVal Pos As Integer, ByVal Separador As String, Optional ByVal TrimValor As Boolean = True) As String
        Dim P As Integer
        Dim Ini, I As Integer

        P = InStr(VStr, Separador, CompareMethod.Binary)
        Ini = 1
        I = 1
        Do While P > 0
            If I = Pos Then
                If TrimValor Then
                    Return Trim(Mid(VStr, Ini, P - Ini))
                Else
                    Return Mid(VStr, Ini, P - Ini)
                End If
            Else
                Ini = P + Len(Separador)
                I = I + 1
                P = InStr(Ini, VStr, Separador, CompareMethod.Binary)
            End If
        Loop

        ' The last field has no separator after it, so it is taken here up to the end of the
        ' string and always trimmed, even when TrimValor is False. A Pos beyond the field count,
        ' or zero or negative, gives an empty string.
        If I = Pos Then
            Return Trim(Mid(VStr, Ini))
        Else
            Return ""
        End If
    End Function

    Public Function SubstituiTexto(ByVal Texto As String, ByVal Antes As String, ByVal Depois As String) As String
        Dim P As Long = InStr(1, Texto, Antes, CompareMethod.Text)
        Dim L As Integer = Len(Depois)
        While P > 0
            Texto = Left(Texto, P - 1) & Depois & Mid(Texto, P + Len(Antes))
            P = InStr(P + L, Texto, Antes, CompareMethod.Text)
        End While
        Return Texto
    End Function

    Public Function NomeSobrenome(ByVal Nome As String) As String
        ' A name with no space is returned as it is. Otherwise, if the left piece is a short title
        ' starting with DR in any case (under five characters, like Dr. or Dra.), the second
        ' space-separated field is added to it. The right piece is added only when it differs from
        ' StrCRight of that left part, so the same word is not output twice.
        If InStr(Nome, " ", CompareMethod.Binary) > 0 Then
            Dim PNome, UNome As String

            PNome = StrCLeft(Nome, " ")
            If UCase(Left(PNome, 2)) = "DR" And Len(PNome) < 5 Then
                PNome = PNome & " " & ObtemCamposSeparador(Nome, 2, " ")
            End If
            UNome = StrCRight(Nome, " ")
            If StrCRight(PNome, " ") <> UNome Then
                Return PNome & " " & UNome
            Else
                Return PNome
            End If
        Else
            Return Nome
        End If
    End Function

    ''' <summary>
    ''' Turns day/month/year text into the long Portuguese form. Anything past ten characters, such
    ''' as a time, is dropped; the text is split on slashes and a two-digit month 01 to 12 becomes
    ''' its name, so dd/03/yyyy gives "dd de março de yyyy". Other month text is kept as is; fewer
    ''' than two slashes makes the indexing throw, and empty input yields Nothing.
    ''' </summary>
    Public Function QueDiaEHoje(Data As String) As String


        Dim ddata As String = ""
        ddata = Data

        If ddata <> "" Then
            Dim dia As String = ""
            Dim mes As String = ""
            Dim ano As String = ""

            If ddata.Length > 10 Then
                ddata = ddata.Remove(10)
            End If
            dia = ddata.Split("/")(0)
            mes = ddata.Split("/")(1)
            ano = ddata.Split("/")(2)

            If mes <> "" Then
                Select Case mes
                    Case "01"
                        mes = "janeiro"
                    Case "02"
                        mes = "fevereiro"
                    Case "03"
                        mes = "março"
                    Case "04"
                        mes = "abril"
                    Case "05"
                        mes = "maio"
                    Case "06"
                        mes = "junho"
                    Case "07"
                        mes = "julho"
                    Case "08"
                        mes = "agosto"
                    Case "09"
                        mes = "setembro"
                    Case "10"
                        mes = "outubro"
                    Case "11"
                        mes = "novembro"
                    Case "12"
                        mes = "dezembro"
                End Select
            End If

            ddata = dia & " de " & mes & " de " & ano

            Return ddata
        End If

    End Function

    ''' <summary>
    ''' Works like ObtemCamposSeparador with a one-character separator taken from the text itself: a
    ''' pipe when VStr contains one, otherwise a comma, and every field is trimmed.
    ''' SubstituiMacrosComuns uses it to split the user INI value and take field 1, 3 or 5.
    ''' </summary>
    Public Function ObtemCampos(ByVal VStr As String, ByVal Pos As Integer) As String
        Dim P As Integer
        Dim Ini, I As Integer
        Dim CampoDel As String

        P = InStr(VStr, "|", CompareMethod.Binary)
        If P > 0 Then
            CampoDel = "|"
        Else
            CampoDel = ","
            P = InStr(VStr, ",", CompareMethod.Binary)
        End If

        Ini = 1
        I = 1
        Do While P > 0
            If I = Pos Then
                Return Trim(Mid(VStr, Ini, P - Ini))
            Else
                Ini = P + 1
                I = I + 1
                P = InStr(Ini, VStr, CampoDel, CompareMethod.Binary)
            End If
        Loop

        If I = Pos Then
            Return Trim(Mid(VStr, Ini))
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Reads the NomeEspecialidade key from the named user's INI in the system folder, with an
    ''' empty default, and trims the result.
    ''' </summary>
    Public Function ObtemEspecialidadeMedico(ByVal NomeUsuarioMedico As String) As String

        Dim especialidade As String = ""

        ' transferir a especialidade para o motor do INI
        especialidade = Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\" & NomeUsuarioMedico & ".INI", "Medicos", "NomeEspecialidade", "")

        Return Trim(especialidade)

    End Function
    Public Sub SubstituiMacrosGerais(ByRef txt As String)
        Dim Empresa As String
        Dim UF As String

        ' Under On Error Resume Next, a statement that raises an error is skipped and the rest
        ' still run, so that macro stays in the text.
        On Error Resume Next

        ' @HORA and @AGORA both become the current time as HH:mm; @HOJE and @DATAATUAL become the
        ' date as dd/MM/yyyy, with the slashes quoted so the culture's date separator is not used.
        txt = SubstituiTexto(txt, "@HORA", Left(Now.ToString("HH:mm"), 5))
        txt = SubstituiTexto(txt, "@AGORA", Left(Now.ToString("HH:mm"), 5))
        txt = SubstituiTexto(txt, "@USUARIO", usuario)
        txt = SubstituiTexto(txt, "@HOJE", System.DateTime.Now.ToString("dd'/'MM'/'yyyy"))
        txt = SubstituiTexto(txt, "@DATAATUAL", System.DateTime.Now.ToString("dd'/'MM'/'yyyy"))

        ' QueDiaEHoje receives Now in the current culture's default format, so these four macros
        ' come out as intended only when that format begins with day/month/year separated by
        ' slashes.
        txt = SubstituiTexto(txt, "@DATAEXTENSA", QueDiaEHoje(System.DateTime.Now.ToString()))
        txt = SubstituiTexto(txt, "@DATAEXTENSO", QueDiaEHoje(System.DateTime.Now.ToString()))
        txt = SubstituiTexto(txt, "@DTEXTENSA", QueDiaEHoje(System.DateTime.Now.ToString()))
        txt = SubstituiTexto(txt, "@DTEXTENSO", QueDiaEHoje(System.DateTime.Now.ToString()))
        txt = SubstituiTexto(txt, "@DIRDADOS", DiretorioDadosPublico)
        txt = SubstituiTexto(txt, "@DIRETORIODADOS", DiretorioDadosPublico)
        ' The personal folder is the user name under the public data folder.
        txt = SubstituiTexto(txt, "@DIRPESSOAL", DiretorioDadosPublico & "\" & usuario)
        txt = SubstituiTexto(txt, "@DIRETORIOPESSOAL", DiretorioDadosPublico & "\" & usuario)

        ' The company INI keys are read only when the text contains some @EMPRESA macro. Plain
        ' @EMPRESA is replaced last because it is a prefix of every longer company macro and would
        ' break them if replaced first.
        If InStr(1, txt, "@EMPRESA", CompareMethod.Text) > 0 Then
            txt = SubstituiTexto(txt, "@EMPRESANOMECOMERCIAL", Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\Doctors.ini", "Empresa", "NomeComercial", ""))
            txt = SubstituiTexto(txt, "@EMPRESANOMEFANTASIA", Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\Doctors.ini", "Empresa", "NomeFantasia", ""))
            txt = SubstituiTexto(txt, "@EMPRESACNPJ", Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\Doctors.ini", "Empresa", "CNPJ", ""))
            txt = SubstituiTexto(txt, "@EMPRESACNES", Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\Doctors.ini", "Empresa", "CodigoCNES", ""))

            txt = SubstituiTexto(txt, "@EMPRESATIPOLOGRADOURO", Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\Doctors.ini", "Empresa", "TipoLogradouro", ""))
            Empresa = Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\Doctors.ini", "Empresa", "Endereco", "")
            ' A pipe-separated address is rejoined with commas and prefixed by the street type and
            ' a space when that type is set, so A|B|C with type T becomes "T A, B, C". An address
            ' without pipes is used unchanged.
            If InStr(Empresa, "|") > 0 Then
                Dim TipoLogr As String = Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\Doctors.ini", "Empresa", "TipoLogradouro", "")
                TipoLogr = IIf(TipoLogr <> "", TipoLogr & " ", "")
                Empresa = (TipoLogr & Replace(Empresa, "|", ", "))
            End If
            txt = SubstituiTexto(txt, "@EMPRESAENDERECO", Empresa)

            txt = SubstituiTexto(txt, "@EMPRESACIDADE", Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\Doctors.ini", "Empresa", "Municipio", ""))
            ' @EMPRESAUF and @EMPRESAESTADO both take the UF key.
            UF = Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\Doctors.ini", "Empresa", "UF", "")
            txt = SubstituiTexto(txt, "@EMPRESAUF", UF)
            txt = SubstituiTexto(txt, "@EMPRESAESTADO", UF)
            txt = SubstituiTexto(txt, "@EMPRESACEP", Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\Doctors.ini", "Empresa", "CEP", ""))
            txt = SubstituiTexto(txt, "@EMPRESA", Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\Doctors.ini", "Empresa", "NomeComercial", ""))


        End If

    End Sub

    ''' <summary>
    ''' Returns Texto unchanged in three cases: either patient record is not loaded, the text holds
    ''' no @, or any exception is thrown. In the last case the message goes to the debug output and
    ''' the partly replaced buffer is dropped.
    ''' </summary>
    Public Function SubstituiMacrosComuns(ByVal Texto As String, Optional ByVal SubstituiMacrosIsoladas As Integer = 0, Optional ByVal EliminaMacrosNaoEncontradas As Integer = 0, Optional ByVal PerguntarUsuarioMacros As Integer = 0) As String

        Dim tabela As New BtrvTable
        Dim tabDoctors As New TabelasDoctors
        Dim I As Integer
        Dim j As Integer
        Dim Convenio As String
        Dim cid As Integer
        Dim estrut As String
        Dim pos As Integer
        Dim nomeusermedico As String = ""           ' variável respresentado o nome do usuário médico logado
        Dim especialidade As String = ""            ' variável representando a especialidade do médico logado
        Dim subs As Integer
        Dim empresa As String
        Dim UF As String

        ' verificar se existe paciente, se nao houver nao faz nada
        If ormPaciente IsNot Nothing AndAlso ormGuia IsNot Nothing Then

            Try
                ' testar a presença de @
                If InStr(Texto, "@", CompareMethod.Binary) = 0 Then
                    Return Texto
                End If

                ' obter dados do usuário médico
                especialidade = Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".INI", "Medicos", "Especialidade", "0")

                txt = Texto

                ' General macros go first, on the field buffer passed by reference.
                Call SubstituiMacrosGerais(txt)

                ' Order matters because of SubstituiTexto's prefix matching: @NOME follows
                ' @NOMESOBRENOME, @FONE follows @FONEADICIONAL and @FONEINDICACAO, and @PROFISSAO
                ' follows the three longer @PROFISSAO macros.
                txt = SubstituiTexto(txt, "@NUMERO", ormPaciente.CodPaciente.ToString)

                txt = SubstituiTexto(txt, "@PRIMEIRONOME", StrCLeft(ormPaciente.Nome, " "))
                txt = SubstituiTexto(txt, "@NOMESOBRENOME", NomeSobrenome(ormPaciente.Nome))
                txt = SubstituiTexto(txt, "@NOME", ULCase(ormPaciente.Nome))
                txt = SubstituiTexto(txt, "@PACIENTE", ormPaciente.Nome)

                txt = SubstituiTexto(txt, "@ENTRADA", ormPaciente.DtEntrada)
                txt = SubstituiTexto(txt, "@DTENTRADA", ormPaciente.DtEntrada)
                txt = SubstituiTexto(txt, "@CIDADE", ormPaciente.Cidade)
                txt = SubstituiTexto(txt, "@NASCIMENTO", ormPaciente.DtNascimento)
                txt = SubstituiTexto(txt, "@DTNASCIMENTO", ormPaciente.DtNascimento)

                ' Any Sexo value other than F, including empty, gives the masculine forms.
                If ormPaciente.Sexo = "F" Then
                    txt = SubstituiTexto(txt, "@SEXO", "Feminino")
                Else
                    txt = SubstituiTexto(txt, "@SEXO", "Masculino")
                End If

                If ormPaciente.Sexo = "F" Then
                    txt = SubstituiTexto(txt, "@SR", "Sra.")
                Else
                    txt = SubstituiTexto(txt, "@SR", "Sr.")
                End If

                txt = SubstituiTexto(txt, "@NATURALIDADE", ormPaciente.Naturalidade)
                txt = SubstituiTexto(txt, "@PROCEDENCIA", ormPaciente.Procedencia)
                txt = SubstituiTexto(txt, "@ENDERECO", ormPaciente.Endereco)
                txt = SubstituiTexto(txt, "@CEP", ormPaciente.CEP)
                txt = SubstituiTexto(txt, "@TELEFONE", ormPaciente.Fone)
                txt = SubstituiTexto(txt, "@FONEADICIONAL", ormPaciente.FoneAdicional)
                txt = SubstituiTexto(txt, "@PAI", ormPaciente.Pai)

                ' Both branches make the same three replacements in a different order; none of
                ' these macros contains another, so the result is the same either way.
                If especialidade = "1" Then
                    txt = SubstituiTexto(txt, "@PROFISSAOPAI", ormGuia.ProfissaoPai)
                    txt = SubstituiTexto(txt, "@MAE", ormPaciente.Mae)
                    txt = SubstituiTexto(txt, "@PROFISSAOMAE", ormGuia.ProfissaoMae)

                Else
                    txt = SubstituiTexto(txt, "@MAE", ormPaciente.Mae)
                    txt = SubstituiTexto(txt, "@PROFISSAOPAI", ormGuia.ProfissaoPai)
                    txt = SubstituiTexto(txt, "@PROFISSAOMAE", ormGuia.ProfissaoMae)

                End If

                txt = SubstituiTexto(txt, "@PROFISSAOCONJUGE", ormPaciente.ProfConjuge)
                txt = SubstituiTexto(txt, "@CONJUGE", ormPaciente.Conjuge)
                txt = SubstituiTexto(txt, "@FONEINDICACAO", ormPaciente.FoneIndicacao)
                txt = SubstituiTexto(txt, "@INDICACAO", ormPaciente.Medico)
                ' @CODIGOCONVENIO and @CODIGOCATEGORIA both receive the patient's convenio code.
                txt = SubstituiTexto(txt, "@CODIGOCONVENIO", ormPaciente.CodConvenio)
                txt = SubstituiTexto(txt, "@CODIGOCATEGORIA", ormPaciente.CodConvenio)
                txt = SubstituiTexto(txt, "@FONE", ormPaciente.Fone)
                txt = SubstituiTexto(txt, "@MATRICULA", ormGuia.Matricula)
                txt = SubstituiTexto(txt, "@VALIDADECARTEIRA", ormGuia.Validade)
                txt = SubstituiTexto(txt, "@PLANO", ormGuia.Plano)
                txt = SubstituiTexto(txt, "@ESTADO", ormPaciente.Estado)
                txt = SubstituiTexto(txt, "@PROFISSAO", ormPaciente.Profissao)
                ' The user's INI holds a value under the user's own name in section Medicos.
                ' ObtemCampos picks field 1 for the full name, 5 for @INFOMEDICO and 3 for
                ' @CRMMEDICO, and the file is read again for each.
                txt = SubstituiTexto(txt, "@MEDICOCOMPLETO", ObtemCampos(Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".ini", "Medicos", usuario, ""), 1))
                txt = SubstituiTexto(txt, "@INFOMEDICO", ObtemCampos(Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".ini", "Medicos", usuario, ""), 5))
                txt = SubstituiTexto(txt, "@CRMMEDICO", ObtemCampos(Global.ZenleTro.UIni.INIRead(DiretorioSistema & "\" & usuario & ".ini", "Medicos", usuario, ""), 3))

                ' This uses the NomeEspecialidade key, not the Especialidade code read at the top.
                txt = SubstituiTexto(txt, "@ESPECIALIDADEMEDICO", ObtemEspecialidadeMedico(usuario))


                Return txt
            Catch ex As Exception
                Debug.Print(ex.Message)
            End Try

        End If

        Return Texto

    End Function


    Public Function ResolverMacrosNovasAgendamento(ByVal Mensagem As String, ByVal NomeAgenda As String, Optional DadosAgendamentoMDL As mdlAgendaMedica = Nothing, Optional DadosAgedamentoDTR As DataRow = Nothing) As String
        Dim m As String = Mensagem

        If m = "" Then Return ""

        Dim arquivo As String = DiretorioSistema & "\" & NomeAgenda & ".ini"
        Dim nomeMedico As String = Global.ZenleTro.UIni.INIRead(arquivo, "Medicos", NomeAgenda, "")
        Dim NomeCompletoMedico As String = ""
        Dim InfoMedico As String = ""

        ' A value made only of pipes counts as empty, so the next source is tried.
        If Replace(nomeMedico, "|", "") <> "" Then
            NomeCompletoMedico = ObtemCamposSeparador(nomeMedico, 1, ",")
            InfoMedico = ObtemCamposSeparador(nomeMedico, 5, ",")
        Else
            nomeMedico = Global.ZenleTro.UIni.INIRead(DoctorsOffice.Util.Geral.DiretorioDados & "\agendas.ini", NomeAgenda, "InfoAgenda", "")

            If Replace(nomeMedico, "|", "") <> "" Then
                NomeCompletoMedico = ObtemCamposSeparador(nomeMedico, 1, "|")
                InfoMedico = ObtemCamposSeparador(nomeMedico, 2, "|")
            Else
                NomeCompletoMedico = NomeAgenda
                InfoMedico = ""
            End If
        End If

        ' NOMECOMPLETOAGENDA is replaced before NOMECOMPLETO, which is its prefix; for the same
        ' reason DATAEXTENSO comes before DATA below.
        m = Replace(m, "@AGENDAMENTO.NOMEAGENDA", NomeAgenda, , , CompareMethod.Text)
        m = Replace(m, "@AGENDAMENTO.NOMECOMPLETOAGENDA", NomeCompletoMedico, , , CompareMethod.Text)
        m = Replace(m, "@AGENDAMENTO.NOMESOBRENOMEAGENDA", NomeSobrenome(NomeCompletoMedico), , , CompareMethod.Text)
        m = Replace(m, "@AGENDAMENTO.PRIMEIRONOMEAGENDA", StrCLeft(NomeCompletoMedico, " "), , , CompareMethod.Text)
        m = Replace(m, "@AGENDAMENTO.NOMECOMPLETO", NomeCompletoMedico, , , CompareMethod.Text)
        m = Replace(m, "@AGENDAMENTO.DESCRICAOAGENDA", InfoMedico, , , CompareMethod.Text)

        Dim nomepaciente As String = ""
        Dim vn() As String
        Dim nome As String = ""
        Dim Sobrenome As String = ""

        ' The model wins when both a model and a row are passed; with neither, only the agenda
        ' macros above are replaced.
        If DadosAgendamentoMDL IsNot Nothing Then

            m = Replace(m, "@AGENDAMENTO.DIASEMANA", GetDayOfWeek(DadosAgendamentoMDL.Data), , , CompareMethod.Text)
            m = Replace(m, "@AGENDAMENTO.DATAEXTENSO", QueDiaEHoje(DadosAgendamentoMDL.Data), , , CompareMethod.Text)

            m = Replace(m, "@AGENDAMENTO.HORA", DadosAgendamentoMDL.Hora.ToUpper(), , , CompareMethod.Text)
            m = Replace(m, "@AGENDAMENTO.DATA", DadosAgendamentoMDL.Data, , , CompareMethod.Text)

            ' The normalized name is split on single spaces. The first word is the first name, the
            ' second word is the surname paired with it, and the last word fills the surname
            ' macro. So "A B C" gives A, "A B" and C, and a one-word name gives that word for all
            ' three.
            nomepaciente = utilGenerics.getStringNormalizada(DadosAgendamentoMDL.NomePaciente.ToString().Trim)
            vn = nomepaciente.Split(" ")
            nome = vn(0)
            If vn.Length > 1 Then
                Sobrenome = vn(1)
            End If


            m = Replace(m, "@AGENDAMENTO.NOMEPACIENTE", nomepaciente, , , CompareMethod.Text)
            m = Replace(m, "@AGENDAMENTO.NOMESOBRENOMEPACIENTE", IIf(Sobrenome <> "", nome & " " & Sobrenome, nome), , , CompareMethod.Text)
            m = Replace(m, "@AGENDAMENTO.PRIMEIRONOMEPACIENTE", nome, , , CompareMethod.Text)
            m = Replace(m, "@AGENDAMENTO.SOBRENOMEPACIENTE", vn(vn.Length - 1), , , CompareMethod.Text)

            ' The user who made the booking is preferred; the attendant name is used when that is
            ' empty.
            m = Replace(m, "@AGENDAMENTO.ATENDENTE", ULCase(IIf(DadosAgendamentoMDL.UsrMarcacao <> "", DadosAgendamentoMDL.UsrMarcacao, DadosAgendamentoMDL.Atendente)), , , CompareMethod.Text)
            ' FICHA is empty for patient code 0. TEMFICHA is NÃO only for 0 and SIM for any other
            ' value.
            m = Replace(m, "@AGENDAMENTO.FICHA", IIf(DadosAgendamentoMDL.CodPaciente <> 0, DadosAgendamentoMDL.CodPaciente.ToString(), ""), , , CompareMethod.Text)
            m = Replace(m, "@AGENDAMENTO.OBSERVACAO", DadosAgendamentoMDL.Observacao.Trim(), , , CompareMethod.Text)
            m = Replace(m, "@AGENDAMENTO.TEMFICHA", IIf(DadosAgendamentoMDL.TemFicha = 0, "NÃO", "SIM"), , , CompareMethod.Text)

            ' Code 0 gives an empty name. Any other code loads the convenio list, which needs
            ' dbConvenio opened by the constructor with a patient or by InicializarDados.
            If DadosAgendamentoMDL.Convenio <> 0 Then
                m = Replace(m, "@AGENDAMENTO.CONVENIO", GetNomeConvenio(DadosAgendamentoMDL.Convenio), , , CompareMethod.Text)
            Else
                m = Replace(m, "@AGENDAMENTO.CONVENIO", "", , , CompareMethod.Text)
            End If

        ElseIf DadosAgedamentoDTR IsNot Nothing Then

            ' The DATA column is trimmed and cut to its first ten characters, so it must hold at
            ' least ten. Column values are compared with 0 through late binding, and CONVENIO is
            ' parsed as a Short before the lookup.
            m = Replace(m, "@AGENDAMENTO.DIASEMANA", GetDayOfWeek(DadosAgedamentoDTR.Item("DATA").ToString().Trim.Substring(0, 10)), , , CompareMethod.Text)
            m = Replace(m, "@AGENDAMENTO.DATAEXTENSO", QueDiaEHoje(DadosAgedamentoDTR.Item("DATA").ToString().Trim.Substring(0, 10)), , , CompareMethod.Text)

            m = Replace(m, "@AGENDAMENTO.HORA", DadosAgedamentoDTR.Item("HORA").ToString().Trim.ToUpper(), , , CompareMethod.Text)
            m = Replace(m, "@AGENDAMENTO.DATA", DadosAgedamentoDTR.Item("DATA").ToString().Trim.Substring(0, 10), , , CompareMethod.Text)


            nomepaciente = utilGenerics.getStringNormalizada(DadosAgedamentoDTR.Item("NOMEPACIENTE").ToString().Trim)
            vn = nomepaciente.Split(" ")

            m = Replace(m, "@AGENDAMENTO.NOMEPACIENTE", nomepaciente, , , CompareMethod.Text)
            m = Replace(m, "@AGENDAMENTO.NOMESOBRENOMEPACIENTE", If(vn.Length > 1, vn(0) & " " & vn(1), vn(0)), , , CompareMethod.Text)
            m = Replace(m, "@AGENDAMENTO.PRIMEIRONOMEPACIENTE", vn(0), , , CompareMethod.Text)
            m = Replace(m, "@AGENDAMENTO.SOBRENOMEPACIENTE", vn(vn.Length - 1), , , CompareMethod.Text)

            m = Replace(m, "@AGENDAMENTO.ATENDENTE", ULCase(IIf(DadosAgedamentoDTR.Item("USRMARCACAO").ToString().Trim() <> "", DadosAgedamentoDTR.Item("USRMARCACAO").ToString().Trim, DadosAgedamentoDTR.Item("ATENDENTE").ToString().Trim)), , , CompareMethod.Text)
            m = Replace(m, "@AGENDAMENTO.FICHA", IIf(DadosAgedamentoDTR.Item("CODPACIENTE") <> 0, DadosAgedamentoDTR.Item("CODPACIENTE").ToString(), ""), , , CompareMethod.Text)
            m = Replace(m, "@AGENDAMENTO.OBSERVACAO", DadosAgedamentoDTR.Item("OBSERVACAO").ToString().Trim(), , , CompareMethod.Text)
            m = Replace(m, "@AGENDAMENTO.TEMFICHA", IIf(DadosAgedamentoDTR.Item("TEMFICHA") = 0, "NÃO", "SIM"), , , CompareMethod.Text)

            If DadosAgedamentoDTR.Item("CONVENIO") <> 0 Then
                m = Replace(m, "@AGENDAMENTO.CONVENIO", GetNomeConvenio(Short.Parse(DadosAgedamentoDTR.Item("CONVENIO").ToString)), , , CompareMethod.Text)
            Else
                m = Replace(m, "@AGENDAMENTO.CONVENIO", "", , , CompareMethod.Text)
            End If

        End If

        Return m
    End Function

    ''' <summary>
    ''' Leaves the tables closed and no patient loaded; until InicializarDados opens them and loads
    ''' a patient, SubstituiMacrosComuns returns its input unchanged.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loads another patient into an instance made with New(): the tables open on the first call
    ''' and stay open until FinalizaTabelas.
    ''' </summary>
    Public Sub InicializarDados(ByVal user As String, ByVal CodPaciente As Integer)
        usuario = user
        codigoPaciente = CodPaciente
        ' Cleared first so that a zero code or a failed open cannot leave the previous patient's
        ' data in the macros.
        ormPaciente = Nothing
        ormGuia = Nothing
        If Not tabelasAbertas Then tabelasAbertas = AbreArquivos()
        ' A failed open keeps the flag False, so the next call tries AbreArquivos again.
        If tabelasAbertas Then
            Call GetPaciente()
            Call GetInfoPaciente()
        End If
    End Sub

    ''' <summary>
    ''' Closes whichever tables exist and clears the flag, so a later InicializarDados opens fresh
    ''' ones through AbreArquivos.
    ''' </summary>
    Public Sub FinalizaTabelas()
        For Each db As ClasseDataAccess In {dbPaciente, dbGuia, dbConvenio}
            If db IsNot Nothing Then db.CloseTable()
        Next
        tabelasAbertas = False
    End Sub

    ''' <summary>
    ''' The appointment macros of a message sent through Meta's official API resolve as in
    ''' ResolverMacrosNovasAgendamento.
    ''' </summary>
    Public Function ResolverMacrosNovasAgendamento_META(ByVal Mensagem As String, ByVal NomeAgenda As String, Optional DadosAgendamentoMDL As mdlAgendaMedica = Nothing, Optional DadosAgedamentoDTR As DataRow = Nothing) As String
        Return ResolverMacrosNovasAgendamento(Mensagem, NomeAgenda, DadosAgendamentoMDL, DadosAgedamentoDTR)
    End Function

End Class

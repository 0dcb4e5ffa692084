' Keeps the database records for the system's images and maps each record to a file on disk.
' GetNewImageObject builds an unsaved record and CreateNewImageFromObject inserts it, re-reads it
' to learn its CodImagem, names the file and attaches tags. Lookups work by id, file name,
' patient, owner or tag; deletes remove the record, its tags and the file; RecoverImageFromFile
' and ConvertImageFolder rebuild records from files already on disk. Every instance shares one
' data-access object and one tag helper, which most table-touching methods open lazily through
' InicializaDataAccess and which Dispose closes. Each instance has its own folder paths, and image
' types are stored as one-letter codes.
Imports ZenleTro
Imports DoctorsOffice.Util
Imports PribeVio
Imports DoctorsOffice.Util.Orms
Imports DoctorsOffice.Util.Engine


Public Class utilImagensDoctors
    ''' <summary>
    ''' Each value indexes the code array in ConverteTipoImagem: 0 F, 1 H, 2 L, 3 U, 4 G, 5 C, and 6
    ''' an empty code, which GetImageByOwner also uses with owner 0 to mean no filter at all.
    ''' </summary>
    Public Enum enumTipoImagem
        eTipoImagemFotoPaciente = 0
        eTipoImagemHistorico = 1
        eTipoImagemLaudo = 2
        eTipoImagemFotoUsuario = 3
        eTipoImagemGenerica = 4
        eTipoImagemChat = 5
        eTipoImagemQualquer = 6
    End Enum

    ''' <summary>
    ''' Nothing until InicializaDataAccess creates it and cleared again by Dispose; WithEvents lets
    ''' daImagens_CreateNewObject supply the objects it fills.
    ''' </summary>
    Shared Private WithEvents daImagens As ClasseDataAccess

    ''' <summary>
    ''' Tags for images are always stored and searched with owner type "I"; Dispose swaps in a fresh
    ''' helper so this field is never left Nothing.
    ''' </summary>
    Shared Private oTags As New utilTags()

    ' Variaveis que armazenam caminhos das variasimagens gerenciadas pelo sistema:
    Public PastaFotos As String
    ''' <summary>
    ''' Several of these point at the same IMAGENS folder by default, so different types can share
    ''' one directory and are told apart by the type letter in the file name.
    ''' </summary>
    Public PastaImagens As String
    Public PastaImagensHistorico As String
    Public PastaImagensLaudo As String
    Public PastaFotosUsuarios As String
    Public PastaImagensChat As String

    ''' <summary>
    ''' Read once when the class is first used, so later changes to Principal.DiretorioSistema do
    ''' not move the database or the image folders.
    ''' </summary>
    Shared Private DiretorioSistema As String = Principal.DiretorioSistema
    Shared Private DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"

    ''' <summary>
    ''' Copied onto the shared tag helper at the start of every GetImageByTag call.
    ''' </summary>
    Public BuscaFonetica As Boolean

    Private UsuarioAtivo As Long

    ''' <summary>
    ''' Returns an unsaved record with CodImagem 0, a new GUID and the current date and time; it
    ''' does not touch the table.
    ''' </summary>
    Public Shared Function GetNewImageObject(ImageType As enumTipoImagem,
                                       Optional ByVal NomeArquivo As String = "",
                                       Optional ByVal ExtensaoArquivo As String = ".jpg",
                                       Optional Titulo As String = "",
                                       Optional ByVal CodPaciente As Long = 0,
                                       Optional ByVal CodDonoImagem As Long = 0,
                                       Optional UsuarioDono As String = "") As ClasseORMImagens

        Dim oImagem As New ClasseORMImagens

        oImagem.CodImagem = 0
        oImagem.GUID = GetGUID()
        oImagem.TipoImagem = ConverteTipoImagem(ImageType)
        oImagem.NomeArquivo = ""
        oImagem.CaminhoArquivo = ""

        ' A name with a backslash is split into file name and folder, for example "FOTOS\5.jpg"
        ' gives NomeArquivo "5.jpg" and CaminhoArquivo "FOTOS"; a backslashed text with no dot is
        ' kept as folder only; a bare name with no dot is dropped.
        If Not NomeArquivo = "" Then
            If InStr(NomeArquivo, "\") = 0 Then
                If InStr(NomeArquivo, ".") > 0 Then
                    oImagem.NomeArquivo = NomeArquivo
                End If
            Else
                If InStr(NomeArquivo, ".") > 0 Then
                    oImagem.NomeArquivo = UString.StrCRight(NomeArquivo, "\")
                    oImagem.CaminhoArquivo = Left(NomeArquivo, Len(NomeArquivo) - Len(oImagem.NomeArquivo) - 1)
                Else
                    oImagem.CaminhoArquivo = NomeArquivo
                End If
            End If
        End If

        ' Trailing backslashes are removed so GetImageFullPath can add exactly one separator
        ' before the file name.
        If Not oImagem.CaminhoArquivo = "" Then
            oImagem.CaminhoArquivo = RTrimChar(oImagem.CaminhoArquivo, "\")
        End If
        ' The extension comes from the file name only when the caller passes "" explicitly;
        ' otherwise the argument is normalized, so "JPG" becomes ".jpg" and "F-12-34.PNG" becomes
        ' ".png", which is how callers passing a file name as extension get its suffix.
        If ExtensaoArquivo = "" And Not oImagem.NomeArquivo = "" Then
            If InStr(NomeArquivo, ".") > 0 Then
                oImagem.Extensao = "." & LCase(UString.StrCRight(oImagem.NomeArquivo, "."))
            End If
        Else
            If InStr(ExtensaoArquivo, ".") > 0 Then
                ExtensaoArquivo = "." & UString.StrCRight(ExtensaoArquivo, ".")
            Else
                ExtensaoArquivo = "." & ExtensaoArquivo
            End If
            oImagem.Extensao = LCase(ExtensaoArquivo)
        End If

        ' Only reachable when "" was passed as extension and no usable file name was found, since
        ' the default ".jpg" always fills Extensao.
        If oImagem.NomeArquivo = "" And oImagem.Extensao = "" Then
            Err.Raise(5000, "Gerando nova imagem", "Vc deve indicar o nome da imagem ou a sua extensão")
        End If

        oImagem.Titulo = Titulo
        oImagem.CodObsGeral = 0
        oImagem.CodPaciente = CodPaciente
        oImagem.CodDonoImagem = CodDonoImagem
        oImagem.ChaveDonoImagem = ""
        ' Date and time are stored as text: the first 10 characters of today's date string go
        ' through UString.DataInvertida, and Hora keeps the last 8 characters of the time string,
        ' such as 14:05:09.
        oImagem.Data = UString.DataInvertida(Left(Date.Today.ToString, 10))
        oImagem.Hora = Right(TimeOfDay.ToString, 8)
        oImagem.UsuariosPermitidos = ""
        oImagem.TipoLocal = ""
        oImagem.LocalArmazenagem = ""
        oImagem.LabelArquivamento = ""
        oImagem.Usuario = UString.ULCase("Operador")
        ' Lowered through ULCase, the same conversion GetImageByOwner applies to its user filter,
        ' so owner lookups match.
        oImagem.UsuarioDono = UString.ULCase(UsuarioDono)
        oImagem.Filler = ""
        oImagem.FillerInt1 = 0
        oImagem.FillerInt2 = 0

        Return oImagem
    End Function

    ''' <summary>
    ''' Returns True only when both the insert and the re-read succeed; on success the caller's
    ''' Imagem is replaced by the stored copy, which carries the CodImagem the table assigned.
    ''' </summary>
    Public Shared Function CreateNewImageFromObject(ByRef Imagem As ClasseORMImagens, Optional Tags As Object = Nothing) As Boolean

        Dim oImage As New ClasseORMImagens

        Dim iTags As Collection

        ' Errors from the data layer or the tag helper do not throw; execution moves to the next
        ' line, so a failed step shows up only through the False result.
        On Error Resume Next
        InicializaDataAccess()
        ' Key 0 is selected before the insert and reselected for the re-read, since the id is
        ' recovered by taking the last record under that key.
        daImagens.SetCurrentKey(0)
        If daImagens.Insert(Imagem) Then
            'Como  campo autoinc ainda não funciona muito bem
            'Vamos buscar o ultimo Imagem
            daImagens.GetFirst(oImage)
            ' Reads under key 0 with no range, as an earlier lookup by name leaves its index and range
            daImagens.GetByFilter(oImage, True, 1, "*", "", "", 0)
            If daImagens.GetLast(oImage) Then
                Imagem = oImage
                ' Names are built only after the id is known, for example type F, patient 12 and
                ' CodImagem 34 give "F-12-34.jpg", which is then saved with Update.
                If Imagem.NomeArquivo = "" Then
                    Imagem.NomeArquivo = GetImageName(Imagem)
                    daImagens.Update(Imagem)
                End If
                'Existe tags a serem colocadas na imagem criada?
                If Not Tags Is Nothing Then
                    ' Tags may be a comma-separated string, turned into a Collection here, or an
                    ' existing Collection passed on unchanged.
                    If VarType(Tags) = VariantType.String Then
                        TransformaStringEmColecao(Tags, iTags, False, ",")
                    Else
                        iTags = Tags
                    End If
                    oTags.InsereTags("I", Imagem.CodPaciente, Imagem.CodImagem, Imagem.ChaveDonoImagem, iTags, Imagem.Usuario, Imagem.UsuarioDono)
                End If
                Return True
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds "type-owner-id.extension", with the owner falling back to CodPaciente; when both are
    ''' 0 the owner part is left out, so a generic image 34 becomes "G-34.png".
    ''' </summary>
    Public Shared Function GetImageName(Imagem As ClasseORMImagens) As String
        Dim CodDono As Long
        CodDono = IIf(Imagem.CodDonoImagem = 0, Imagem.CodPaciente, Imagem.CodDonoImagem)
        GetImageName = Imagem.TipoImagem & "-" &
                       IIf(CodDono, CodDono & "-", "") &
                       Imagem.CodImagem &
                       Imagem.Extensao
    End Function

    ''' <summary>
    ''' Wraps GetNewImageObject and CreateNewImageFromObject, setting ChaveDonoImagem in between
    ''' because the builder takes no owner key; returns the stored record or Nothing.
    ''' </summary>
    Public Shared Function CreateNewImage(ImageType As enumTipoImagem,
                                       Optional ByVal NomeArquivo As String = "",
                                       Optional ByVal ExtensaoArquivo As String = ".jpg",
                                       Optional Titulo As String = "",
                                       Optional ByVal CodPaciente As Long = 0,
                                       Optional ByVal CodDonoImagem As Long = 0,
                                       Optional ByVal Tags As Object = Nothing,
                                       Optional UsuarioDono As String = "",
                                       Optional ChaveDonoImagem As String = "") As ClasseORMImagens
        Dim Imagem As New ClasseORMImagens

        On Error Resume Next
        InicializaDataAccess()
        Imagem = GetNewImageObject(ImageType, NomeArquivo, ExtensaoArquivo, Titulo, CodPaciente, CodDonoImagem, UsuarioDono)
        If Not Imagem Is Nothing Then
            Imagem.ChaveDonoImagem = ChaveDonoImagem
            If CreateNewImageFromObject(Imagem, Tags) Then
                CreateNewImage = Imagem
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing when no record has that id.
    ''' </summary>
    Public Function GetImageByID(CodImagem As Long) As ClasseORMImagens
        Dim oImagem As New ClasseORMImagens()
        InicializaDataAccess()
        If daImagens.GetById(oImagem, CodImagem) Then
            GetImageByID = oImagem
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The match is on type code plus exact file name, with single quotes doubled for the filter;
    ''' all matching records are returned, and key 2 stays selected after the call.
    ''' </summary>
    Public Shared Function GetImageByFileName(NomeArquivoImagem As String, TipoImagem As enumTipoImagem) As Collection
        Dim iImagens As New Collection
        InicializaDataAccess()
        ' Pega apenas o nome do arquivo se vier com o path:
        If InStr(NomeArquivoImagem, "\") > 0 Then
            NomeArquivoImagem = UString.StrCRight(NomeArquivoImagem, "\")
        End If
        daImagens.SetCurrentKey(2)
        If daImagens.GetByFilter(iImagens, True, 0, "*", "TIPOIMAGEM='" & ConverteTipoImagem(TipoImagem) & "' AND NOMEARQUIVO='" & Replace(NomeArquivoImagem, "'", "''") & "'", "", -1) Then
            GetImageByFileName = iImagens
        Else
            Debug.Print(daImagens.LastErrorDescription)
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Finds tag records of type "I" for the given tags, then loads each tagged image by
    ''' CodDonoTag; returns Nothing rather than an empty Collection when no image is found.
    ''' </summary>
    Public Function GetImageByTag(ParamArray Tags() As Object) As Collection

        Dim iImagem As Collection
        Dim iImagens As New Collection
        InicializaDataAccess()
        oTags.BuscaFonetica = BuscaFonetica
        If oTags.GetTags(iImagens, "I", Tags) Then
            Dim oTag As ClasseORMTags
            Dim oImagem As ClasseORMImagens

            For Each oTag In iImagens
                oImagem = GetImageByID(oTag.CodDonoTag)
                If Not oImagem Is Nothing Then
                    If iImagem Is Nothing Then iImagem = New Collection
                    ' Images are keyed by their CodImagem text, so an image reached through
                    ' several tags is added once and Add never meets a duplicate key.
                    If Not iImagem.Contains(CStr(oImagem.CodImagem)) Then iImagem.Add(oImagem, oImagem.CodImagem)
                End If
            Next

        End If
        GetImageByTag = iImagem
    End Function

    Public Function GetImageByPaciente(CodPaciente As Long) As Collection
        Dim iImagens As New Collection
        InicializaDataAccess()
        ' Filters on patient only, so images of every type for that patient are returned.
        If daImagens.GetByFilter(iImagens, True, 0, "*", "CodPaciente=" & CodPaciente, "", -1) Then
            GetImageByPaciente = iImagens
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Qualquer with owner 0 returns every image, owner -1 returns every image of the type, and any
    ''' other owner narrows to that type and owner; a non-empty Usuario adds a filter on
    ''' UsuarioDono.
    ''' </summary>
    Public Function GetImageByOwner(TipoImagem As enumTipoImagem, CodDonoImagem As Long, Optional ByVal Usuario As String = "") As Collection
        Dim iImagens As New Collection
        Dim sFiltro As String
        Dim sFiltroUsuario As String
        Dim Tipo As String
        InicializaDataAccess()
        Tipo = ConverteTipoImagem(TipoImagem)
        If Not Usuario = "" Then
            sFiltroUsuario = "UsuarioDono='" & Replace(UString.ULCase(Usuario), "'", "''") & "'"
        End If
        If TipoImagem = enumTipoImagem.eTipoImagemQualquer And CodDonoImagem = 0 Then
            sFiltro = ""
        Else
            If Not CodDonoImagem = -1 Then
                sFiltro = "TipoImagem='" & Tipo & "' AND CodDonoImagem=" & CodDonoImagem
            Else
                sFiltro = "TipoImagem='" & Tipo & "'"
            End If
        End If

        If daImagens.GetByFilter(iImagens, True, 0, "*", sFiltro, sFiltroUsuario, -1) Then
            Return iImagens
        Else
            Return Nothing

        End If
    End Function

    ''' <summary>
    ''' Qualquer has no folder and is ignored.
    ''' </summary>
    Public Sub SetImageFolder(TipoImagem As enumTipoImagem, PastaImagem As String)
        Select Case TipoImagem
            Case enumTipoImagem.eTipoImagemFotoPaciente
                PastaFotos = PastaImagem
            Case enumTipoImagem.eTipoImagemFotoUsuario
                PastaFotosUsuarios = PastaImagem
            Case enumTipoImagem.eTipoImagemGenerica
                PastaImagens = PastaImagem
            Case enumTipoImagem.eTipoImagemHistorico
                PastaImagensHistorico = PastaImagem
            Case enumTipoImagem.eTipoImagemLaudo
                PastaImagensLaudo = PastaImagem
            Case enumTipoImagem.eTipoImagemChat
                PastaImagensChat = PastaImagem
        End Select
    End Sub

    ''' <summary>
    ''' Patient photos go into a subfolder named by the last digit of CodPaciente, so patient 1234
    ''' resolves to PastaFotos\4; unknown codes resolve as generic images through
    ''' ConverteTipoImagemEnum.
    ''' </summary>
    Public Function GetImagePath(Imagem As ClasseORMImagens) As String

        Select Case ConverteTipoImagemEnum(Trim(Imagem.TipoImagem))

            Case enumTipoImagem.eTipoImagemFotoPaciente
                GetImagePath = PastaFotos & "\" & Right(Imagem.CodPaciente, 1)
            Case enumTipoImagem.eTipoImagemFotoUsuario
                GetImagePath = PastaFotosUsuarios
            Case enumTipoImagem.eTipoImagemGenerica
                GetImagePath = PastaImagens
            Case enumTipoImagem.eTipoImagemHistorico
                GetImagePath = PastaImagensHistorico
            Case enumTipoImagem.eTipoImagemLaudo
                GetImagePath = PastaImagensLaudo
            Case enumTipoImagem.eTipoImagemChat
                GetImagePath = PastaImagensChat
        End Select
    End Function

    ''' <summary>
    ''' A CaminhoArquivo without a drive colon or "\\" is treated as relative to the type folder,
    ''' for example "sub" with "G-34.png" gives PastaImagens\sub\G-34.png; any other stored path is
    ''' used as is; an empty path or IgnorarCaminhoImagem uses the type folder alone.
    ''' </summary>
    Public Function GetImageFullPath(Imagem As ClasseORMImagens, Optional IgnorarCaminhoImagem As Boolean = False) As String
        If Not Imagem.CaminhoArquivo = "" And Not IgnorarCaminhoImagem Then
            If InStr(Imagem.CaminhoArquivo, ":") = 0 And InStr(Imagem.CaminhoArquivo, "\\") = 0 Then
                GetImageFullPath = GetImagePath(Imagem) & IIf(Left(Imagem.CaminhoArquivo, 1) = "\", "", "\") & Imagem.CaminhoArquivo & "\" & Imagem.NomeArquivo
            Else
                GetImageFullPath = Imagem.CaminhoArquivo & "\" & Imagem.NomeArquivo
            End If
        Else
            GetImageFullPath = GetImagePath(Imagem) & "\" & Imagem.NomeArquivo
        End If
    End Function

    ''' <summary>
    ''' The record goes first, then its tags, then the file; the result is True only if the record
    ''' was deleted and either the file was kept or Kill raised no error, so a missing file gives
    ''' False after the record is already gone.
    ''' </summary>
    Public Function DeleteImage(Imagem As ClasseORMImagens, Optional ByVal EliminaArquivoImagem As Boolean = True) As Boolean
        On Error Resume Next
        InicializaDataAccess()
        DeleteImage = False
        If daImagens.Delete(Imagem) Then
            DeleteImageTags(Imagem)
            If EliminaArquivoImagem Then
                Err.Clear()
                Kill(GetImageFullPath(Imagem))
                If Err.Number = 0 Then
                    DeleteImage = True
                End If
            Else
                DeleteImage = True
            End If

        End If
    End Function

    ''' <summary>
    ''' Counts only images for which DeleteImage returned True.
    ''' </summary>
    Public Function DeleteImageByPaciente(CodPaciente As Long, Optional ByVal EliminaArquivoImagem As Boolean = True) As Long
        Dim iImagem As Collection
        Dim oImagem As ClasseORMImagens
        Dim Contador As Long

        Contador = 0
        iImagem = GetImageByPaciente(CodPaciente)

        If Not iImagem Is Nothing Then
            For Each oImagem In iImagem
                If DeleteImage(oImagem, EliminaArquivoImagem) Then
                    Contador += 1
                End If
            Next
        End If

        DeleteImageByPaciente = Contador
    End Function

    ''' <summary>
    ''' Removes every tag owned by this CodImagem under owner type "I".
    ''' </summary>
    Public Function DeleteImageTags(Imagem As ClasseORMImagens) As Boolean
        oTags.DeleteTagsByOwner(Imagem.CodImagem, "I")
    End Function

    Public Function UpdateImage(Imagem As ClasseORMImagens) As Boolean
        InicializaDataAccess()
        Return daImagens.Update(Imagem)
    End Function

    ''' <summary>
    ''' Parses names in the GetImageName format, for example "F-12-34.jpg" gives type F, owner 12
    ''' and id 34; names without an owner part such as "G-34.png" give id 0 from the missing third
    ''' field and are skipped.
    ''' </summary>
    Public Function RecoverImageFromFile(NomeArquivo As String, Usuario As String, Optional ByVal CodDonoIgualCodPaciente As Boolean = True) As Boolean
        Dim oImagem As ClasseORMImagens
        Dim TipoImagem As utilImagensDoctors.enumTipoImagem
        Dim CodDono As Long
        Dim CodImagem As Long
        Dim Arquivo As String

        On Error Resume Next
        Err.Clear()
        RecoverImageFromFile = False
        If InStr(NomeArquivo, "-") = 0 Or NomeArquivo = "" Then
            ' Exc. imagem nao padrao
        Else
            Arquivo = UString.StrCRight(NomeArquivo, "\")
            TipoImagem = ConverteTipoImagemEnum(ObtemCamposSeparador(Arquivo, 1, "-", True))
            CodDono = Val(ObtemCamposSeparador(Arquivo, 2, "-", True))
            CodImagem = Val(UString.StrCLeft(ObtemCamposSeparador(Arquivo, 3, "-", True), "."))
            If CodDono <> 0 And CodImagem <> 0 Then
                ' The bare file name serves as both name and extension so the suffix comes from
                ' the file; the owner also becomes CodPaciente unless CodDonoIgualCodPaciente is
                ' False.
                oImagem = GetNewImageObject(TipoImagem, Arquivo, Arquivo, , IIf(CodDonoIgualCodPaciente, CodDono, 0), CodDono)
                oImagem.CodImagem = CodImagem
                ' Date and time come from the file's timestamp instead of the current moment set
                ' by GetNewImageObject.
                oImagem.Data = UString.DataInvertida(FileDateTime(NomeArquivo))
                oImagem.Hora = Right(FileDateTime(NomeArquivo).ToString, 8)
                ' Assigned directly, without the ULCase conversion GetNewImageObject applies.
                oImagem.UsuarioDono = Usuario
                If CreateNewImageFromObject(oImagem) Then
                    RecoverImageFromFile = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Registers files already on disk that have no record yet; for top-level patient photos it
    ''' visits the subfolders 0 to 9, the layout GetImagePath uses, and returns True if any
    ''' subfolder was processed.
    ''' </summary>
    Public Function ConvertImageFolder(Pasta As String, TipoImagem As enumTipoImagem, Optional ByVal Recursao As Boolean = False) As Boolean
        Dim NomeArquivo As String
        Dim oImagem As ClasseORMImagens
        Dim CodPaciente As Long, CodImagem As Long
        Dim Pos As Integer
        On Error Resume Next
        Err.Clear()
        InicializaDataAccess()
        NomeArquivo = Dir(Pasta & "\*.")
        ' An empty or failing listing returns False, except on the top-level patient photo call,
        ' which always goes on to the digit subfolders.
        If (NomeArquivo = "" Or Not Err.Number = 0) And Not (TipoImagem = enumTipoImagem.eTipoImagemFotoPaciente And Not Recursao) Then
            ConvertImageFolder = False
        Else
            If TipoImagem = enumTipoImagem.eTipoImagemFotoPaciente And Not Recursao Then
                Dim Convertido As Boolean
                Convertido = ConvertImageFolder(Pasta & "\0", TipoImagem, True)
                Convertido = Convertido Or ConvertImageFolder(Pasta & "\1", TipoImagem, True)
                Convertido = Convertido Or ConvertImageFolder(Pasta & "\2", TipoImagem, True)
                Convertido = Convertido Or ConvertImageFolder(Pasta & "\3", TipoImagem, True)
                Convertido = Convertido Or ConvertImageFolder(Pasta & "\4", TipoImagem, True)
                Convertido = Convertido Or ConvertImageFolder(Pasta & "\5", TipoImagem, True)
                Convertido = Convertido Or ConvertImageFolder(Pasta & "\6", TipoImagem, True)
                Convertido = Convertido Or ConvertImageFolder(Pasta & "\7", TipoImagem, True)
                Convertido = Convertido Or ConvertImageFolder(Pasta & "\8", TipoImagem, True)
                Convertido = Convertido Or ConvertImageFolder(Pasta & "\9", TipoImagem, True)
                ConvertImageFolder = Convertido
            Else
                ConvertImageFolder = True
                ' Dir() without arguments continues the listing started above, so nothing inside
                ' the loop may start another Dir listing; the loop also stops on any error.
                While Not NomeArquivo = "" And Err.Number = 0

                    ' Testa se imagem ja esta no auditor:

                    If daImagens.GetByFilter(oImagem, True, 1, "*", "TipoImagem='" & ConverteTipoImagem(TipoImagem) & "' AND NomeArquivo='" & Replace(NomeArquivo, "'", "''") & "'", "", -1) Then
                    Else
                        Select Case TipoImagem
                            Case enumTipoImagem.eTipoImagemFotoPaciente, enumTipoImagem.eTipoImagemHistorico, enumTipoImagem.eTipoImagemLaudo
                                ' Pega numero do paciente antes do hifen token de passe:
                                Pos = InStr(NomeArquivo, "-")
                                ' For example "1234-ab.jpg" gives patient 1234, while "012345.jpg"
                                ' takes the first 6 characters and gives 12345.
                                If Pos > 0 Then
                                    CodPaciente = Val(Left(NomeArquivo, Pos - 1))
                                Else
                                    ' Nao tem token de passe. Pega todos os 6 digitos do NR:
                                    CodPaciente = Val(Left(NomeArquivo, 6))
                                End If
                                ' This value is passed to CreateNewImage as the owner code, so the
                                ' patient also becomes the image owner.
                                CodImagem = CodPaciente
                            Case Else
                                CodPaciente = 0
                                CodImagem = 0
                        End Select

                        ' The file name serves as both name and extension; with no backslash in
                        ' it, CaminhoArquivo stays empty and the path resolves to the type folder.
                        oImagem = CreateNewImage(TipoImagem, NomeArquivo, NomeArquivo, , CodPaciente, CodImagem)

                    End If

                    NomeArquivo = Dir()

                End While
            End If

        End If

    End Function

    ''' <summary>
    ''' Returns early with the default False when the object already exists; callers ignore the
    ''' result, and after a failed Init the object stays set, so later calls do not retry until
    ''' Dispose clears it.
    ''' </summary>
    Private Shared Function InicializaDataAccess() As Boolean

        If Not daImagens Is Nothing Then Exit Function

        daImagens = New ClasseDataAccess()
        daImagens.DataBasePath = DiretorioDadosPublico

        daImagens.Init(TabelasDoctors.enumTabelasDoctors.TabelaDoctorsImagens)
        If Not daImagens.Init(TabelasDoctors.enumTabelasDoctors.TabelaDoctorsImagens) Then
            Debug.Print(daImagens.LastError.ToString & "; " & daImagens.LastErrorDescription)
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Indexes the array by the enum value, so Qualquer yields "" and any value outside 0 to 6
    ''' raises an index error.
    ''' </summary>
    Private Shared Function ConverteTipoImagem(ImageType As enumTipoImagem) As String
        Dim TipoImagem
        TipoImagem = New String() {"F", "H", "L", "U", "G", "C", ""}
        ConverteTipoImagem = TipoImagem(ImageType)
    End Function

    ''' <summary>
    ''' "G", the code ConverteTipoImagem gives generic images, falls to Case Else, which also yields
    ''' Generica, so every code the forward conversion produces maps back to its type.
    ''' </summary>
    Private Function ConverteTipoImagemEnum(TipoImagem As String) As enumTipoImagem
        Select Case TipoImagem
            Case "F"
                ConverteTipoImagemEnum = enumTipoImagem.eTipoImagemFotoPaciente
            Case "H"
                ConverteTipoImagemEnum = enumTipoImagem.eTipoImagemHistorico
            Case "L"
                ConverteTipoImagemEnum = enumTipoImagem.eTipoImagemLaudo
            Case "U"
                ConverteTipoImagemEnum = enumTipoImagem.eTipoImagemFotoUsuario
            Case "I"
                ConverteTipoImagemEnum = enumTipoImagem.eTipoImagemGenerica
            Case "C"
                ConverteTipoImagemEnum = enumTipoImagem.eTipoImagemChat
            Case Else
                ConverteTipoImagemEnum = enumTipoImagem.eTipoImagemGenerica
        End Select
    End Function

    ''' <summary>
    ''' Historico, laudo, user photos and generic images share the IMAGENS folder; only the chat
    ''' folder is created here if it is missing.
    ''' </summary>
    Public Sub New()
        If DiretorioDadosPublico = "" Then Exit Sub

        PastaFotos = DiretorioDadosPublico & "\FOTOS"
        PastaImagens = DiretorioDadosPublico & "\IMAGENS"
        PastaImagensHistorico = DiretorioDadosPublico & "\IMAGENS"
        PastaImagensLaudo = DiretorioDadosPublico & "\IMAGENS"
        PastaFotosUsuarios = DiretorioDadosPublico & "\IMAGENS"
        PastaImagensChat = DiretorioDadosPublico & "\IMAGENS\CHAT"

        CriaPastasImagens()

    End Sub

    Private Sub Class_Terminate()
        Me.Dispose()
    End Sub

    Public Sub Dispose()

        ' daImagens and oTags are shared, so disposing one instance affects all of them. daImagens
        ' is cleared after CloseTable, so InicializaDataAccess reopens it on the next call.
        If Not daImagens Is Nothing Then
            daImagens.CloseTable()
            daImagens = Nothing
        End If

        ' Shared helper: replacing it affects every instance, and the new one is ready for the
        ' next tag call.
        If Not oTags Is Nothing Then oTags.Dispose()
        oTags = New utilTags()

    End Sub

    ''' <summary>
    ''' Supplies a fresh record whenever the data-access object raises CreateNewObject to get an
    ''' object to fill.
    ''' </summary>
    Private Shared Sub daImagens_CreateNewObject(ByRef Obj As Object) Handles daImagens.CreateNewObject
        Obj = New ClasseORMImagens()
    End Sub

    ''' <summary>
    ''' Returns the images of Imagens1 whose CodImagem text is a key in Imagens2; a missing key
    ''' raises an error that Resume Next swallows, and the Err check skips that image.
    ''' </summary>
    Private Function ObtemImagensIguais(Imagens1 As Collection, Imagens2 As Collection) As Collection
        Dim Imagem1 As ClasseORMImagens
        Dim Imagem As ClasseORMImagens
        Dim Imagens As New Collection

        On Error Resume Next

        For Each Imagem In Imagens1
            Err.Clear()
            Imagem1 = Imagens2(CStr(Imagem.CodImagem))
            If Err.Number = 0 Then
                Imagens.Add(Imagem)
            End If
        Next

        ObtemImagensIguais = Imagens

    End Function
    ''' <summary>
    ''' Splits a comma-separated list and fills a Collection with the tag helper's results for owner
    ''' type "I".
    ''' </summary>
    Private Function ObtemImagensTag(Tag As String) As Collection
        Dim iImagens As New Collection

        Dim sTags() As Object
        sTags = Split(Tag, ",")
        oTags.GetTagsArray(iImagens, "I", sTags, "")

        ObtemImagensTag = iImagens

    End Function

    Private Sub CriaPastasImagens()
        CriaPastaSeNaoExistir(PastaImagensChat)
    End Sub
    ''' <summary>
    ''' Any error here is swallowed and cleared before returning, so construction goes on even if
    ''' the folder cannot be made.
    ''' </summary>
    Private Sub CriaPastaSeNaoExistir(Pasta As String)
        Dim ArquivoCompleto As String

        On Error Resume Next
        Err.Clear()
        ArquivoCompleto = Dir(Pasta, vbDirectory)
        If ArquivoCompleto = "" Or Not Err.Equals(0) Then
            ' nao existe: Crie a pasta;
            MkDir(PastaImagensChat)
        End If
        Err.Clear()

    End Sub


End Class

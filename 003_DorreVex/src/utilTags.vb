''' <summary>
''' Stores and searches tag records in one tag table through a lazily created data-access object,
''' linking each tag to an owner code, a patient code, a tag type and, optionally, a doctor. The
''' ParamArray entry points copy or flatten their arguments into arrays and pass them to the
''' matching *Array method. That method runs one query per tag through ObtemTags or
''' ObtemTagsPorPaciente and intersects the results by CodDonoTag in ObtemTagsIguais, so only owners
''' holding every requested tag remain. InsereTags reuses the owner search to find an existing tag
''' and raise its score, inserting a new record only when none is found. The public BuscaFonetica
''' flag is read by both query builders and switches matching to the phonetic column, while the key
''' field of the data-access object is changed during multi-tag searches and reset afterwards.
''' </summary>
Public Class utilTags
    Public Enum enumTipoTag
        eTipoTagHistorico = 0
        eTipoTagFicha = 1
        eTipoTagLaudo = 2
        eTipoTagImagem = 3
        eTipoTagGenerico = 4
    End Enum

    ''' <summary>
    ''' Created once by InicializaDataAccess and shared by every method. Its CollectionKeyField is
    ''' temporary state that multi-tag searches set to "CodDonoTag" and set back to "" when they
    ''' finish.
    ''' </summary>
    Private WithEvents daTags As DoctorsOffice.Util.ClasseDataAccess
    Private VetTipoTag As Object
    ''' <summary>
    ''' When True, ObtemTags and ObtemTagsPorPaciente compare the TagFonetica column against
    ''' StringFonetica of the search text instead of comparing the Tag column against the raw text.
    ''' </summary>
    Public BuscaFonetica As Boolean

    ''' <summary>
    ''' Returns Nothing when the data-access object cannot load a record with this ID.
    ''' </summary>
    Public Function GetTagByID(ByVal IdTag As Long) As DoctorsOffice.Util.Orms.ClasseORMTags
        Dim Tag As New DoctorsOffice.Util.Orms.ClasseORMTags
        InicializaDataAccess()
        If daTags.GetById(Tag, IdTag) Then
            GetTagByID = Tag
        Else
            GetTagByID = Nothing
        End If
    End Function

    ''' <summary>
    ''' Flattens the arguments into one array: strings are copied as they are, and each collection
    ''' is expanded in place. For example, ("a", {"b","c"}) starts as two slots, grows by Count-1 =
    ''' 1 slot, and ends as "a","b","c". Arguments that are neither strings nor collections are not
    ''' copied, which leaves empty slots at the end that GetTagsArray skips.
    ''' </summary>
    Public Function GetTags(ByRef Resultado As Collection, ByVal TipoTag As String, ByVal ParamArray Tags() As Object) As Boolean
        Dim I As Integer
        Dim j As Integer
        Dim k As Long
        Dim VetTags() As Object
        Dim UltTag As Integer


        ReDim VetTags(UBound(Tags))
        k = 0
        For I = 0 To UBound(Tags)
            If VarType(Tags(I)) = VariantType.String Then
                VetTags(k) = Tags(I)
                k += 1
            ElseIf isCollection(Tags(I)) Then
                ' The collection already takes one slot, so only Count-1 extra slots are needed.
                ReDim Preserve VetTags(UBound(VetTags) + Tags(I).Count - 1)
                UltTag = Tags(I).Count
                For j = 1 To UltTag
                    VetTags(k) = Tags(I)(j)
                    k += 1
                Next
            End If
        Next

        Return GetTagsArray(Resultado, TipoTag, VetTags)
    End Function

    ''' <summary>
    ''' Each array element is searched separately and the results are intersected by owner, so the
    ''' result holds the first tag's records for owners that have all the tags. For example, if "a"
    ''' is held by owners 5 and 7 and "b" by owners 7 and 9, only owner 7's "a" record remains. A
    ''' single element such as "a,b" is split by ObtemTags, and its matches are pooled rather than
    ''' intersected. If the first element is empty, every tag of the type is loaded.
    ''' </summary>
    Public Function GetTagsArray(ByRef Resultado As Collection, ByVal TipoTag As String, ByVal Tags() As Object, Optional ByVal Medico As String = "") As Boolean
        Dim I As Integer
        Dim ResultadoTemp As Collection
        Dim CarregaTodos As Boolean
        Dim UltTag As Integer
        Dim Parcial As Collection


        InicializaDataAccess()

        ' The doctor is stored upper-cased by InsereTags, so the filter value is upper-cased here
        ' to match.
        Medico = UCase(Medico)

        UltTag = UBound(Tags)
        If UltTag <> -1 Then
            If Tags(0) <> "" Then
                ' The key field is set before the queries so that the collections filled for the
                ' later tags can be looked up by CodDonoTag in ObtemTagsIguais. It is cleared
                ' afterwards so that other queries are not affected.
                daTags.CollectionKeyField = "CodDonoTag"
                ResultadoTemp = ObtemTags(Tags(0), TipoTag, , Medico)
                For I = 1 To UltTag
                    If Tags(I) <> "" Then
                        Parcial = ObtemTags(Tags(I), TipoTag, , Medico)
                        ResultadoTemp = ObtemTagsIguais(ResultadoTemp, Parcial)
                    End If
                Next
                daTags.CollectionKeyField = ""
            Else
                ResultadoTemp = ObtemTags("", TipoTag, , Medico)
            End If
        Else
            ResultadoTemp = ObtemTags("", TipoTag, , Medico)
        End If

        Resultado = ResultadoTemp

        If ResultadoTemp Is Nothing Then
            GetTagsArray = False
        Else
            GetTagsArray = ResultadoTemp.Count > 0
        End If
    End Function

    ''' <summary>
    ''' When no tags are given, VetTags stays unallocated. GetTagsByOwnerArray then takes its
    ''' load-all branch because its UBound call fails.
    ''' </summary>
    Public Function GetTagsByOwner(ByRef Resultado As Object, ByVal DonoTag As Long, ByVal TipoTag As String, ByVal ParamArray Tags() As Object) As Boolean
        Dim VetTags() As Object
        Dim I As Integer


        If UBound(Tags) <> -1 Then
            ReDim VetTags(UBound(Tags))
            For I = 0 To UBound(Tags)
                VetTags(I) = Tags(I)
            Next
        End If

        Return GetTagsByOwnerArray(Resultado, DonoTag, TipoTag, VetTags)
    End Function

    Public Function GetTagsByPaciente(ByRef Resultado As Object, ByVal CodPaciente As Long, ByVal TipoTag As String, ByVal ParamArray Tags() As Object) As Boolean
        Dim VetTags() As Object
        Dim I As Integer


        If UBound(Tags) <> -1 Then
            ReDim VetTags(UBound(Tags))
            For I = 0 To UBound(Tags)
                VetTags(I) = Tags(I)
            Next
        End If

        Return GetTagsByPacienteArray(Resultado, CodPaciente, TipoTag, VetTags)
    End Function

    ''' <summary>
    ''' A NewScore of 0 means "add one", so a score of 3 becomes 4; because of this rule, the score
    ''' can never be set to 0 explicitly. Returns the result of the update.
    ''' </summary>
    Public Function UpdateTagScore(ByVal Tag As DoctorsOffice.Util.Orms.ClasseORMTags, Optional ByVal NewScore As Long = 0) As Boolean
        InicializaDataAccess()
        If NewScore = 0 Then
            Tag.Score = Tag.Score + 1
        Else
            Tag.Score = NewScore
        End If

        UpdateTagScore = daTags.Update(Tag)
    End Function

    ''' <summary>
    ''' The type of the value passed in Resultado chooses the output. A tag object receives the
    ''' first matching record, while Nothing or a collection receives the whole collection. The
    ''' owner filter is applied, but no doctor filter is.
    ''' </summary>
    Public Function GetTagsByOwnerArray(ByRef Resultado As Object, ByVal DonoTag As Long, ByVal TipoTag As String, ByVal Tags() As Object) As Boolean
        ' With Resume Next, an unallocated Tags array makes UBound fail and set Err. That error
        ' sends the search to the branch with no tags. Reading item 1 of an empty result also
        ' fails harmlessly and leaves the caller's object unchanged.
        On Error Resume Next
        Dim I As Integer
        Dim ResultadoTemp As Collection
        Dim ParcialTemp As Collection
        Dim UltTag As Integer
        Dim TipoResultado As Boolean

        ' Clears any earlier error so that a stale Err.Number cannot force the no-tags branch.
        Err.Clear()
        InicializaDataAccess()

        If Resultado Is Nothing Then
            TipoResultado = True
        ElseIf TypeOf Resultado Is DoctorsOffice.Util.Orms.ClasseORMTags Then
            TipoResultado = False
        Else
            TipoResultado = True
        End If

        UltTag = UBound(Tags)
        If UltTag <> -1 And Err.Number = 0 Then
            ResultadoTemp = ObtemTags(Tags(0), TipoTag, DonoTag)
            ' This is set only after the first query, because ObtemTagsIguais looks up keys in its
            ' second argument alone.
            daTags.CollectionKeyField = "CodDonoTag"
            For I = 1 To UltTag
                ParcialTemp = ObtemTags(Tags(I), TipoTag, DonoTag)
                ResultadoTemp = ObtemTagsIguais(ResultadoTemp, ParcialTemp)
            Next
            daTags.CollectionKeyField = ""
        Else
            ResultadoTemp = ObtemTags("", TipoTag, DonoTag)
        End If

        ' InsereTags relies on this branch: it passes a new tag object and receives the stored
        ' record, whose score it then increments.
        If Not TipoResultado Then
            Resultado = ResultadoTemp(1)
        ElseIf Resultado Is Nothing OrElse isCollection(Resultado) Then
            Resultado = ResultadoTemp
        End If

        GetTagsByOwnerArray = ResultadoTemp.Count > 0
    End Function

    ''' <summary>
    ''' Works like GetTagsByOwnerArray, but filters on CodPaciente through ObtemTagsPorPaciente. A
    ''' CodPaciente of 0 means no patient filter.
    ''' </summary>
    Public Function GetTagsByPacienteArray(ByRef Resultado As Object, ByVal CodPaciente As Long, ByVal TipoTag As String, ByVal Tags() As Object) As Boolean
        On Error Resume Next
        Dim I As Integer
        Dim ResultadoTemp As Collection
        Dim ParcialTemp As Collection
        Dim UltTag As Integer
        Dim TipoResultado As Boolean


        Err.Clear()
        InicializaDataAccess()

        If Resultado Is Nothing Then
            TipoResultado = True
        ElseIf TypeOf Resultado Is DoctorsOffice.Util.Orms.ClasseORMTags Then
            TipoResultado = False
        Else
            TipoResultado = True
        End If

        UltTag = UBound(Tags)
        If UltTag <> -1 And Err.Number = 0 Then
            ResultadoTemp = ObtemTagsPorPaciente(Tags(0), TipoTag, CodPaciente)
            daTags.CollectionKeyField = "CodDonoTag"
            For I = 1 To UltTag
                ParcialTemp = ObtemTagsPorPaciente(Tags(I), TipoTag, CodPaciente)
                ResultadoTemp = ObtemTagsIguais(ResultadoTemp, ParcialTemp)
            Next
            daTags.CollectionKeyField = ""
        Else
            ResultadoTemp = ObtemTagsPorPaciente("", TipoTag, CodPaciente)
        End If

        If Not TipoResultado Then
            Resultado = ResultadoTemp(1)
        ElseIf Resultado Is Nothing OrElse isCollection(Resultado) Then
            Resultado = ResultadoTemp
        End If

        GetTagsByPacienteArray = ResultadoTemp.Count > 0
    End Function

    ''' <summary>
    ''' Unlike GetTagsByOwner, this does not check for an empty ParamArray before copying it.
    ''' </summary>
    Public Function GetOwnerByTags(ByRef Resultado As Collection, ByVal TipoTag As String, ByVal ParamArray Tags() As Object) As Boolean
        Dim VetTags() As Object
        Dim I As Integer


        ReDim VetTags(UBound(Tags))
        For I = 0 To UBound(Tags)
            VetTags(I) = Tags(I)
        Next

        Return GetOwnerByTagsArray(Resultado, TipoTag, VetTags)
    End Function

    ''' <summary>
    ''' Collects the distinct CodDonoTag values of owners holding all the given tags. They are
    ''' appended to the collection passed in, or to a new one if Nothing is passed. The True/False
    ''' result counts items that were already in the passed collection as well.
    ''' </summary>
    Public Function GetOwnerByTagsArray(ByRef Resultado As Collection, ByVal TipoTag As String, ByVal Tags() As Object) As Boolean
        On Error Resume Next
        Dim VetTags As Collection
        Dim OutraTag As DoctorsOffice.Util.Orms.ClasseORMTags
        Dim ResultadoIntero As Collection


        Err.Clear()
        ResultadoIntero = Resultado

        If GetTagsArray(VetTags, TipoTag, Tags) Then
            For Each OutraTag In VetTags
                If ResultadoIntero Is Nothing Then
                    ResultadoIntero = New Collection
                End If
                ' Owner codes are also used as keys, so adding the same owner a second time fails.
                ' Resume Next absorbs that failure, which means each owner appears only once.
                ResultadoIntero.Add(OutraTag.CodDonoTag, OutraTag.CodDonoTag)
            Next
        End If
        Resultado = ResultadoIntero

        Err.Clear()

        If ResultadoIntero Is Nothing Then
            GetOwnerByTagsArray = False
        ElseIf ResultadoIntero.Count > 0 Then
            GetOwnerByTagsArray = True
        Else
            GetOwnerByTagsArray = False
        End If
    End Function

    ''' <summary>
    ''' A string in Tags is split on commas by TransformaStringEmColecao; any other value is used
    ''' directly as a one-based collection. A leading "*" marks an internal tag and is removed
    ''' before lookup and storage. Tags that already exist for this owner and type only have their
    ''' score increased. The returned collection holds just the newly inserted records, or Nothing
    ''' if none was inserted.
    ''' </summary>
    Public Function InsereTags(ByVal TipoTag As String, ByVal CodPaciente As Long, ByVal CodDonoTag As Long, ByVal ChaveDonoTag As String, ByVal Tags As Object, ByVal Usuario As String, Optional ByVal MedicoDonoTags As String = "") As Collection
        Dim I As Integer
        Dim NovaTag As DoctorsOffice.Util.Orms.ClasseORMTags
        Dim VetTags As Collection
        Dim Resultado As Collection

        InicializaDataAccess()

        Select Case VarType(Tags)
            Case VariantType.String
                TransformaStringEmColecao(Tags, VetTags, False, ",")
            Case Else
                VetTags = Tags
        End Select

        For I = 1 To VetTags.Count
            If VetTags(I) <> "" Then
                NovaTag = New DoctorsOffice.Util.Orms.ClasseORMTags
                ' The existing-tag check uses the text without its "*". Because no doctor filter
                ' is applied, a tag stored under another doctor for the same owner also counts as
                ' existing.
                If GetTagsByOwner(NovaTag, CodDonoTag, TipoTag, IIf(Left(VetTags(I), 1) = "*", Mid(VetTags(I), 2), VetTags(I))) Then
                    UpdateTagScore(NovaTag)
                Else
                    NovaTag = New DoctorsOffice.Util.Orms.ClasseORMTags
                    NovaTag.CodTag = 0
                    NovaTag.GUID = GetGUID()
                    NovaTag.TipoTag = TipoTag
                    NovaTag.Data = Global.ZenleTro.UString.DataInvertida(Left(Date.Today.ToString, 10))
                    NovaTag.Hora = Global.ZenleTro.UString.Right(TimeOfDay.ToString, 5)
                    NovaTag.CodDonoTag = CodDonoTag
                    NovaTag.CodPaciente = CodPaciente
                    NovaTag.ChaveDonoTag = ChaveDonoTag
                    If Left(VetTags(I), 1) = "*" Then
                        NovaTag.Tag = Mid(VetTags(I), 2)
                        NovaTag.TagInterna = "S"
                    Else
                        NovaTag.Tag = VetTags(I)
                        NovaTag.TagInterna = "N"
                    End If
                    ' TagFonetica is the column that phonetic searches compare against when
                    ' BuscaFonetica is on.
                    NovaTag.TagFonetica = Global.ZenleTro.UString.StringFonetica(VetTags(I))
                    NovaTag.Score = 1
                    NovaTag.Medico = UCase(MedicoDonoTags)
                    ' An exception raised while assigning Usuario is ignored, so the insert still
                    ' goes ahead.
                    Try
                        NovaTag.Usuario = Usuario
                    Catch ex As Exception

                    End Try

                    ' Only inserts that succeed are reported back to the caller; a failed insert
                    ' is silently left out.
                    If daTags.Insert(NovaTag) Then
                        If Resultado Is Nothing Then
                            Resultado = New Collection
                        End If
                        Resultado.Add(NovaTag)
                    End If
                End If
            End If

        Next

        InsereTags = Resultado
    End Function

    Public Sub DeleteTagsByOwner(ByVal CodDonoTag As Long, ByVal TipoTag As String)
        Dim TagColl As New Collection
        Dim OutraTag As DoctorsOffice.Util.Orms.ClasseORMTags

        InicializaDataAccess()
        If daTags.GetByFilter(TagColl, True, 0, "*", "TipoTag='" & TipoTag & "' AND CodDonoTag=" & CodDonoTag, "", -1) Then
            For Each OutraTag In TagColl
                daTags.Delete(OutraTag)
            Next
        End If
    End Sub

    ''' <summary>
    ''' An empty TipoTag deletes the patient's tags of every type.
    ''' </summary>
    Public Sub DeleteTagsByPaciente(ByVal CodPaciente As Long, Optional ByVal TipoTag As String = "")
        Dim TagColl As New Collection
        Dim OutraTag As DoctorsOffice.Util.Orms.ClasseORMTags

        InicializaDataAccess()
        If TipoTag <> "" Then
            If daTags.GetByFilter(TagColl, True, 0, "*", "CodPaciente=" & CodPaciente & " AND TipoTag='" & TipoTag & "'", "", -1) Then
                For Each OutraTag In TagColl
                    daTags.Delete(OutraTag)
                Next
            End If
        Else
            If daTags.GetByFilter(TagColl, True, 0, "*", "CodPaciente=" & CodPaciente, "", -1) Then
                For Each OutraTag In TagColl
                    daTags.Delete(OutraTag)
                Next
            End If
        End If
    End Sub

    Public Function DeleteTagByID(ByVal TagID As Long) As Boolean
        Dim TagORM As New DoctorsOffice.Util.Orms.ClasseORMTags

        InicializaDataAccess()
        If daTags.GetById(TagORM, TagID) Then
            DeleteTagByID = daTags.Delete(TagORM)
        Else
            DeleteTagByID = False
        End If
    End Function

    ''' <summary>
    ''' Loads every record in the tag table and deletes each one.
    ''' </summary>
    Public Sub DeleteAll()
        Dim TagColl As New Collection
        Dim OutraTag As DoctorsOffice.Util.Orms.ClasseORMTags

        InicializaDataAccess()
        If daTags.GetAll(TagColl, -1) Then
            For Each OutraTag In TagColl
                daTags.Delete(OutraTag)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Creates the data-access object only on the first call; every public method that touches the
    ''' table calls this first. DataBasePath is set through the type name, so it is set before Init
    ''' for all instances, pointing at the Dados folder under the system directory.
    ''' </summary>
    Private Sub InicializaDataAccess()
        If daTags Is Nothing Then
            daTags = New DoctorsOffice.Util.ClasseDataAccess
            DoctorsOffice.Util.ClasseDataAccess.DataBasePath = Principal.DiretorioSistema & "\Dados"
            daTags.Init(DoctorsOffice.Util.TabelasDoctors.enumTabelasDoctors.eTRNTags, DoctorsOffice.Util.ClasseDataAccess.enumDataBaseType.eDBBtrieveDRPATH, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the items of Tags1, in their original order, whose CodDonoTag exists as a key in
    ''' Tags2. A missing key raises an error that Resume Next absorbs, and Err.Number then tells a
    ''' hit from a miss.
    ''' </summary>
    Private Function ObtemTagsIguais(ByVal Tags1 As Collection, ByVal Tags2 As Collection) As Collection
        On Error Resume Next
        Dim Tag1 As DoctorsOffice.Util.Orms.ClasseORMTags
        Dim Tag2 As DoctorsOffice.Util.Orms.ClasseORMTags
        Dim Resultado As New Collection


        For Each Tag1 In Tags1
            ' Cleared on each pass so that a miss for one tag does not make later tags look like
            ' misses.
            Err.Clear()
            Tag2 = Tags2.Item(CStr(Tag1.CodDonoTag))
            If Err.Number = 0 Then
                Resultado.Add(Tag1)
            End If
        Next

        ObtemTagsIguais = Resultado
    End Function

    ''' <summary>
    ''' Each comma-separated part of Tag gets its own query, and all matches are added to the same
    ''' collection. An empty Tag loads everything that matches the type, owner and doctor filters.
    ''' An empty TipoTag or a DonoTag of 0 drops that condition, so owner 0 cannot be searched for
    ''' specifically.
    ''' </summary>
    Private Function ObtemTags(ByVal Tag As String, ByVal TipoTag As String, Optional ByVal DonoTag As Long = 0, Optional ByVal MedicoTag As String = "") As Collection
        Dim I As Integer
        Dim TagsTemp() As String
        Dim Resultado As New Collection
        Dim Campo As String
        Dim FilterMedico As String


        If BuscaFonetica Then
            Campo = "TagFonetica"
        Else
            Campo = "Tag"
        End If

        If MedicoTag <> "" Then
            FilterMedico = "Medico='" & MedicoTag & "'"
        End If

        If Tag <> "" Then
            TagsTemp = Split(Tag, ",")
            For I = 0 To UBound(TagsTemp)
                If BuscaFonetica Then
                    ' The phonetic form is computed before quotes are escaped, so it is made from
                    ' the text as the user typed it.
                    TagsTemp(I) = Global.ZenleTro.UString.StringFonetica(TagsTemp(I))
                End If
                ' Single quotes are doubled so that a tag such as O'Neil stays inside the quoted
                ' literal of the filter.
                TagsTemp(I) = Replace(TagsTemp(I), "'", "''")

                If TipoTag <> "" Then
                    If DonoTag = 0 Then
                        If daTags.GetByFilter(Resultado, True, 0, "*", "TipoTag='" & TipoTag & "' AND " & Campo & "='" & TagsTemp(I) & "'", FilterMedico, -1) Then
                        End If
                    Else
                        daTags.GetByFilter(Resultado, True, 0, "*", "TipoTag='" & TipoTag & "' AND CodDonoTag=" & DonoTag & " AND " & Campo & "='" & TagsTemp(I) & "'", FilterMedico, -1)
                    End If
                Else
                    If DonoTag = 0 Then
                        If daTags.GetByFilter(Resultado, True, 0, "*", Campo & "='" & TagsTemp(I) & "'", FilterMedico, -1) Then
                        End If
                    Else
                        ' The owner condition and the doctor condition are joined with AND into
                        ' the second filter text; with no doctor, only the owner condition is
                        ' sent.
                        daTags.GetByFilter(Resultado, True, 0, "*", Campo & "='" & TagsTemp(I) & "'", "CodDonoTag=" & DonoTag & IIf(FilterMedico <> "", " AND " & FilterMedico, ""), -1)
                    End If
                End If
            Next
        Else
            If TipoTag <> "" Then
                If DonoTag = 0 Then
                    daTags.GetByFilter(Resultado, True, 0, "*", "TipoTag='" & TipoTag & "'", FilterMedico, -1)
                Else
                    daTags.GetByFilter(Resultado, True, 0, "*", "TipoTag='" & TipoTag & "' AND CodDonoTag=" & DonoTag, FilterMedico, -1)
                End If
            Else
                If DonoTag = 0 Then
                    daTags.GetByFilter(Resultado, True, 0, "*", "", FilterMedico, -1)
                Else
                    daTags.GetByFilter(Resultado, True, 0, "*", "CodDonoTag=" & DonoTag, FilterMedico, -1)
                End If
            End If
        End If

        ObtemTags = Resultado
    End Function

    ''' <summary>
    ''' Mirrors ObtemTags, but the optional filter is CodPaciente instead of the owner code, and a
    ''' value of 0 again means no patient filter.
    ''' </summary>
    Private Function ObtemTagsPorPaciente(ByVal Tag As String, ByVal TipoTag As String, Optional ByVal CodPaciente As Long = 0, Optional ByVal MedicoTag As String = "") As Collection
        Dim I As Integer
        Dim TagsTemp() As String
        Dim Resultado As New Collection
        Dim Campo As String
        Dim FilterMedico As String


        If BuscaFonetica Then
            Campo = "TagFonetica"
        Else
            Campo = "Tag"
        End If

        If MedicoTag <> "" Then
            FilterMedico = "Medico='" & MedicoTag & "'"
        End If

        If Tag <> "" Then
            TagsTemp = Split(Tag, ",")
            For I = 0 To UBound(TagsTemp)
                If BuscaFonetica Then
                    TagsTemp(I) = Global.ZenleTro.UString.StringFonetica(TagsTemp(I))
                End If
                TagsTemp(I) = Replace(TagsTemp(I), "'", "''")
                If TipoTag <> "" Then
                    If CodPaciente = 0 Then
                        If daTags.GetByFilter(Resultado, True, 0, "*", "TipoTag='" & TipoTag & "' AND " & Campo & "='" & TagsTemp(I) & "'", FilterMedico, -1) Then
                        End If
                    Else
                        If BuscaFonetica Then
                            ' In phonetic mode with a patient, the TagFonetica condition goes into
                            ' the second filter text together with the doctor condition. Without
                            ' phonetic mode, the Tag column is compared in the first filter text.
                            daTags.GetByFilter(Resultado, True, 0, "*", "TipoTag='" & TipoTag & "' AND CodPaciente=" & CodPaciente, FilterMedico & IIf(FilterMedico <> "", " AND ", "") & Campo & "='" & TagsTemp(I) & "'", -1)
                        Else
                            daTags.GetByFilter(Resultado, True, 0, "*", "TipoTag='" & TipoTag & "' AND CodPaciente=" & CodPaciente & " AND Tag='" & TagsTemp(I) & "'", FilterMedico, -1)
                        End If
                    End If
                Else
                    If CodPaciente = 0 Then
                        daTags.GetByFilter(Resultado, True, 0, "*", Campo & "='" & TagsTemp(I) & "'", FilterMedico, -1)
                    Else
                        daTags.GetByFilter(Resultado, True, 0, "*", Campo & "='" & TagsTemp(I) & "'", "CodPaciente=" & CodPaciente & IIf(FilterMedico <> "", " AND " & FilterMedico, ""), -1)
                    End If
                End If
            Next
        Else
            If TipoTag <> "" Then
                If CodPaciente = 0 Then
                    daTags.GetByFilter(Resultado, True, 0, "*", "TipoTag='" & TipoTag & "'", FilterMedico, -1)
                Else
                    daTags.GetByFilter(Resultado, True, 0, "*", "CodPaciente=" & CodPaciente & " AND TipoTag='" & TipoTag & "'", FilterMedico, -1)
                End If
            Else
                If CodPaciente = 0 Then
                    daTags.GetByFilter(Resultado, True, 0, "*", "", FilterMedico, -1)
                Else
                    daTags.GetByFilter(Resultado, True, 0, "*", "CodPaciente=" & CodPaciente, FilterMedico, -1)
                End If
            End If
        End If

        ObtemTagsPorPaciente = Resultado
    End Function

    Private Sub Class_Initialize()

    End Sub

    Private Sub Class_Terminate()
        Dispose()
    End Sub

    ''' <summary>
    ''' Closes the table only if InicializaDataAccess has created the data-access object.
    ''' </summary>
    Public Sub Dispose()
        If Not daTags Is Nothing Then
            daTags.CloseTable()
        End If
    End Sub

    Private Sub daTags_CreateNewObject(ByVal Obj As Object)
        Obj = New DoctorsOffice.Util.Orms.ClasseORMTags
    End Sub


End Class

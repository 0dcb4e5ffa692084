Imports DoctorsOffice.Util

Namespace CALROLIA.DAL
    ''' <summary>
    ''' Wraps four ClasseDataAccess tables opened as Btrieve: quotation header, quotation items,
    ''' general notes and suppliers. On failure, each operation returns False and copies that
    ''' accessor's LastError and LastErrorDescription into this object's properties.
    ''' </summary>
    Public Class dalCotacao
        ''' <summary>
        ''' Holds the error code of the last failed call. Successful calls leave it unchanged, so
        ''' read it only after a False or 0 result.
        ''' </summary>
        Property LastError() As Integer
        Property LastErrorDescription() As String
        Private tabelas As New TabelasDoctors

        Private Property DiretorioPrivadoDados() As String
        Private Property DiretorioPublicoDados() As String

#Region "Propriedades DataAccess"
        Private Property dbCotacaoHeader() As ClasseDataAccess
        Private Property dbCotacaoItens() As ClasseDataAccess
        Private Property dbObsGeral() As ClasseDataAccess
        Private Property dbFornecedor() As ClasseDataAccess
#End Region

        ''' <summary>
        ''' Creates the four accessors without opening any table. AbreConexoes has to run before any
        ''' Get, Update or Insert.
        ''' </summary>
        Public Sub New(DataBasePublicPath As String)
            'Init objetos

            DiretorioPublicoDados = DataBasePublicPath
            dbCotacaoHeader = New ClasseDataAccess
            ' DataBasePath is set through the class name, so it is one shared value for every
            ' ClasseDataAccess instance. The last assignment applies to all accessors.
            ClasseDataAccess.DataBasePath = DiretorioPublicoDados
            dbCotacaoItens = New ClasseDataAccess
            ClasseDataAccess.DataBasePath = DiretorioPublicoDados
            dbObsGeral = New ClasseDataAccess
            ClasseDataAccess.DataBasePath = DiretorioPublicoDados
            dbFornecedor = New ClasseDataAccess
            ClasseDataAccess.DataBasePath = DiretorioPublicoDados
        End Sub
        ''' <summary>
        ''' Sets the public path through the other constructor first, then stores the private path.
        ''' </summary>
        Public Sub New(DataBasePublicPath As String, DataBasePrivatePath As String)
            Me.New(DataBasePublicPath)
            DiretorioPrivadoDados = DataBasePrivatePath
        End Sub
        ''' <summary>
        ''' Fills orm with the general-note record whose key is id. A False from the accessor
        ''' returns False with the error copied. Exceptions are rethrown with ex.ToString as the
        ''' message, so that text includes the original stack trace.
        ''' </summary>
        Public Function GetObsGeralByCod(ByRef orm As DoctorsOffice.Util.Orms.ClasseORMObsGeral, id As Long) As Boolean
            Try
                If dbObsGeral.GetById(orm, id) = False Then
                    Me.LastError = dbObsGeral.LastError
                    Me.LastErrorDescription = dbObsGeral.LastErrorDescription
                    Return False
                End If
            Catch ex As Exception
                Throw New Exception(ex.ToString)
            End Try
            Return True
        End Function
        ''' <summary>
        ''' Writes obs back to the notes table, with the same error reporting as GetObsGeralByCod.
        ''' </summary>
        Public Function DbUpdateObsGeral(ByVal obs As DoctorsOffice.Util.Orms.ClasseORMObsGeral) As Boolean
            Try
                If dbObsGeral.Update(obs) = False Then
                    LastError = dbObsGeral.LastError
                    LastErrorDescription = dbObsGeral.LastErrorDescription
                    Return False
                End If
            Catch ex As Exception
                Throw New Exception(ex.ToString)
            End Try
            Return True
        End Function
        ''' <summary>
        ''' Adds obs as a new note record. The caller supplies the code, for example from
        ''' GetNewCodObsGeral.
        ''' </summary>
        Public Function DbInsertObsGeral(ByVal obs As DoctorsOffice.Util.Orms.ClasseORMObsGeral) As Boolean
            Try
                If dbObsGeral.Insert(obs) = False Then
                    LastError = dbObsGeral.LastError
                    LastErrorDescription = dbObsGeral.LastErrorDescription
                    Return False
                End If
            Catch ex As Exception
                Throw New Exception(ex.ToString)
            End Try
            Return True
        End Function
        ''' <summary>
        ''' Derives the next note code from the last record in the notes table; for example, a last
        ''' CodObs of 41 yields 42. Returns 0 when GetLast fails, with the error stored.
        ''' </summary>
        Public Function GetNewCodObsGeral() As Integer
            Try
                Dim ormObs As New DoctorsOffice.Util.Orms.ClasseORMObsGeral
                If Not dbObsGeral.GetLast(ormObs) Then
                    LastError = dbObsGeral.LastError
                    LastErrorDescription = dbObsGeral.LastErrorDescription
                    Return 0
                End If
                Return ormObs.CodObs + 1
            Catch ex As Exception
                Throw New Exception(ex.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Reads one quotation item by its key into orm, reporting failures as False plus
        ''' LastError.
        ''' </summary>
        Public Function GetCotacaoItemByIDSeq(ByRef orm As DoctorsOffice.Util.Orms.ClasseORMCotacaoItens, id As Long) As Boolean
            Try
                If dbCotacaoItens.GetById(orm, id) = False Then
                    LastError = dbCotacaoItens.LastError
                    LastErrorDescription = dbCotacaoItens.LastErrorDescription
                    Return False
                End If
            Catch ex As Exception
                Throw New Exception(ex.ToString)
            End Try
            Return True
        End Function
        Public Function DbUpdateCotacaoItem(ByVal item As DoctorsOffice.Util.Orms.ClasseORMCotacaoItens) As Boolean
            Try
                If dbCotacaoItens.Update(item) = False Then
                    LastError = dbCotacaoItens.LastError
                    LastErrorDescription = dbCotacaoItens.LastErrorDescription
                    Return False
                End If
            Catch ex As Exception
                Throw New Exception(ex.ToString)
            End Try
            Return True
        End Function
        ''' <summary>
        ''' orm is passed ByVal. The caller therefore sees only changes the accessor makes to the
        ''' object's members, not a replacement object.
        ''' </summary>
        Public Function GetFornecedorByCod(ByVal orm As DoctorsOffice.Util.Orms.ClasseORMFornecedores, id As Integer) As Boolean
            Try
                If dbFornecedor.GetById(orm, id) = False Then
                    LastError = dbFornecedor.LastError
                    LastErrorDescription = dbFornecedor.LastErrorDescription
                    Return False
                End If
            Catch ex As Exception
                Throw New Exception(ex.ToString)
            End Try
            Return True
        End Function
        ''' <summary>
        ''' Updates the supplier record held in orm, with the same False-plus-LastError reporting.
        ''' </summary>
        Public Function DbUpdateFornecedor(ByVal orm As DoctorsOffice.Util.Orms.ClasseORMFornecedores) As Boolean
            Try
                If dbFornecedor.Update(orm) = False Then
                    LastError = dbFornecedor.LastError
                    LastErrorDescription = dbFornecedor.LastErrorDescription
                    Return False
                End If
            Catch ex As Exception
                Throw New Exception(ex.ToString)
            End Try
            Return True
        End Function


        ''' <summary>
        ''' Initializes the four tables in a fixed order and stops at the first failure, returning
        ''' False with that table's error. Tables opened before the failure stay open, so
        ''' FechaConexoes is still needed.
        ''' </summary>
        Public Function AbreConexoes() As Boolean
            'cotacao header
            If dbCotacaoHeader.Init(TabelasDoctors.enumTabelasDoctors.H_COTACAO, ClasseDataAccess.enumDataBaseType.BTRIEVE, Nothing) = False Then
                LastError = dbCotacaoHeader.LastError
                LastErrorDescription = dbCotacaoHeader.LastErrorDescription
                Return False
            End If
            'cotacao item
            If dbCotacaoItens.Init(TabelasDoctors.enumTabelasDoctors.H_COTITEM, ClasseDataAccess.enumDataBaseType.BTRIEVE, Nothing) = False Then
                LastError = dbCotacaoItens.LastError
                LastErrorDescription = dbCotacaoItens.LastErrorDescription
                Return False
            End If
            'Obs Geral
            If dbObsGeral.Init(TabelasDoctors.enumTabelasDoctors.OBSGERAL, ClasseDataAccess.enumDataBaseType.BTRIEVE, Nothing) = False Then
                LastError = dbObsGeral.LastError
                LastErrorDescription = dbObsGeral.LastErrorDescription
                Return False
            End If
            'fornecedor
            If dbFornecedor.Init(TabelasDoctors.enumTabelasDoctors.FORNECEDORES, ClasseDataAccess.enumDataBaseType.BTRIEVE, Nothing) = False Then
                LastError = dbFornecedor.LastError
                LastErrorDescription = dbFornecedor.LastErrorDescription
                Return False
            End If

            Return True
        End Function
        ''' <summary>
        ''' Calls CloseTable on each accessor that is not Nothing, in the same order the tables were
        ''' opened.
        ''' </summary>
        Public Sub FechaConexoes()
            'cotacao header
            If dbCotacaoHeader IsNot Nothing Then
                dbCotacaoHeader.CloseTable()
            End If
            'cotacao item
            If dbCotacaoItens IsNot Nothing Then
                dbCotacaoItens.CloseTable()
            End If
            'obs geral
            If dbObsGeral IsNot Nothing Then
                dbObsGeral.CloseTable()
            End If
            'fornecedor
            If dbFornecedor IsNot Nothing Then
                dbFornecedor.CloseTable()
            End If
        End Sub
    End Class
End Namespace

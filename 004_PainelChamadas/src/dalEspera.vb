''' <summary>
''' Access to queue entries in the Fila table. The table is opened on the first lookup and reused
''' until FecharConexoes.
''' </summary>
Public Class dalEspera
    Private DiretorioDados As String
    Private dbEspera As DoctorsOffice.Util.ClasseDataAccess
    Private colEspera As Collection
    Private ormEspera As DoctorsOffice.Util.Orms.ClasseORMEspera

    Public Property LastError As Integer
    Public Property LastErrorDescription As String

    Public Sub New(DataBasePublicPath As String)
        DiretorioDados = DataBasePublicPath
    End Sub

    ''' <summary>
    ''' Returns False when opening or the lookup fails, copying LastError and LastErrorDescription.
    ''' </summary>
    Public Function GetEsperaByIdSeq(ByRef orm As DoctorsOffice.Util.Orms.ClasseORMEspera,
                             ByVal idSeq As Integer
                            ) As Boolean

        If dbEspera Is Nothing Then
            If Not AbreConexoes() Then
                Return False
            End If
        End If

        If dbEspera.GetById(orm, idSeq) Then

            Return True
        Else
            LastError = dbEspera.LastError
            LastErrorDescription = dbEspera.LastErrorDescription
            Return False
        End If
    End Function

    ''' <summary>
    ''' Needs a prior AbreConexoes or GetEsperaByIdSeq; before that, dbEspera is Nothing.
    ''' </summary>
    Public Function SetUpdate(
                      ByRef orm As DoctorsOffice.Util.Orms.ClasseORMEspera) As Boolean

        Return dbEspera.Update(orm)

    End Function

    Public Function AbreConexoes() As Boolean
        If dbEspera Is Nothing Then
            dbEspera = New DoctorsOffice.Util.ClasseDataAccess
        End If
        ' Init runs only when there is no table or it is closed, so repeated calls reuse the open
        ' table.
        If dbEspera.Table Is Nothing OrElse Not dbEspera.Table.IsOpen Then
            If Not dbEspera.Init(DoctorsOffice.Util.TabelasDoctors.enumTabelasDoctors.Fila) Then
                LastError = dbEspera.LastError
                LastErrorDescription = dbEspera.LastErrorDescription
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Close errors are discarded. dbEspera is kept, so AbreConexoes can reopen the table.
    ''' </summary>
    Public Sub FecharConexoes()
        If dbEspera IsNot Nothing Then
            Try
                dbEspera.CloseTable()
            Catch ex As Exception

            End Try
        End If
    End Sub

End Class

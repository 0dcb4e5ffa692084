' Wraps the Btrieve Clinica table behind shared methods that read a patient's rows and insert or
' update rows. Each data method first checks the shared dbClinica handle and calls AbreArquivos
' only when the handle is missing or closed, so all callers share one open table until
' FechaArquivos closes it. Because dbClinica is declared WithEvents, each new instance assigned in
' AbreArquivos is wired to dbClinica_CreateNewObject. Results are reported through the shared
' LastEvent fields.
Imports DoctorsOffice.Util
Imports DoctorsOffice.Util.Orms
Imports ZenleTro
Imports DoctorsOffice.Util.Utils
Imports PribeVio

Namespace cmdHandlers
    Public Class cmdClinica

        Public Shared LastEventDescription As String
        Public Shared LastEventHadError As String

        Public Shared WithEvents dbClinica As DoctorsOffice.Util.ClasseDataAccess
        Private Shared DiretorioSistema As String = Principal.DiretorioSistema
        Private Shared DiretorioDadosPublico As String = DiretorioSistema & "\DADOS"

        ''' <summary>
        ''' Supplies the empty ClasseORMClinica that the data layer asks for through
        ''' CreateNewObject.
        ''' </summary>
        Private Shared Sub dbClinica_CreateNewObject(ByRef Obj As Object) Handles dbClinica.CreateNewObject
            Obj = New ClasseORMClinica
        End Sub

        Public Shared Function getClinicaByPaciente(codPaciente As Integer, ByRef colClinica As Collection) As Boolean
            LastEventDescription = ""
            LastEventHadError = ""
            If Not dbClinica Is Nothing AndAlso dbClinica.Table.IsOpen = True Then
                'tabela ja esta aberta nothing a fazer
            Else
                ' When the open fails, the handle is closed before the failure is reported.
                If AbreArquivos() = False Then
                    FechaArquivos()
                    LastEventHadError = True
                    LastEventDescription = "erro;Não foi possível abrir tabela Clinica"
                    Return False
                End If
            End If

            ' A collection supplied by the caller is passed on as it is; only Nothing is replaced
            ' with a new one.
            If colClinica Is Nothing Then
                colClinica = New Collection
            End If
            ' For example, codPaciente 42 gives the filter CODPACIENTE=42.
            Dim filter As String = "CODPACIENTE=" & codPaciente.ToString
            If Not dbClinica.GetByFilter(colClinica, True, 0, "*", filter, "", 0) Then
                ' The error flag follows the data layer's LastError code, so a failed read with
                ' LastError 0 returns False without raising the flag.
                LastEventHadError = dbClinica.LastError <> 0
                LastEventDescription = dbClinica.LastErrorDescription
                Return False
            End If
            Return True
        End Function

        Public Shared Function InsertLinhaClinica(orm As ClasseORMClinica) As Boolean
            LastEventDescription = ""
            LastEventHadError = ""
            If Not dbClinica Is Nothing AndAlso dbClinica.Table.IsOpen = True Then
                'tabela ja esta aberta nothing a fazer
            Else
                If AbreArquivos() = False Then
                    FechaArquivos()
                    LastEventHadError = True
                    LastEventDescription = "erro;Não foi possível abrir tabela Clinica"
                    Return False
                End If
            End If

            If dbClinica.Insert(orm) = False Then
                LastEventDescription = dbClinica.LastError
                LastEventHadError = dbClinica.LastError <> 0
            End If
            Return True
        End Function
        Public Shared Function UpdateLinhaClinica(orm As ClasseORMClinica) As Boolean
            LastEventDescription = ""
            LastEventHadError = ""
            If Not dbClinica Is Nothing AndAlso dbClinica.Table.IsOpen = True Then
                'tabela ja esta aberta nothing a fazer
            Else
                If AbreArquivos() = False Then
                    FechaArquivos()
                    LastEventHadError = True
                    LastEventDescription = "erro;Não foi possível abrir tabela Clinica"
                    Return False
                End If
            End If

            If dbClinica.Update(orm) = False Then
                LastEventDescription = dbClinica.LastError
                LastEventHadError = dbClinica.LastError <> 0
            End If
            Return True
        End Function

        ''' <summary>
        ''' Creates a new handle on each call and replaces any previous one; the shared path is
        ''' assigned before Init, so the Clinica table is opened from the DADOS folder.
        ''' </summary>
        Private Shared Function AbreArquivos() As Boolean
            dbClinica = New ClasseDataAccess
            ClasseDataAccess.DataBasePath = DiretorioDadosPublico
            If Not dbClinica.Init(TabelasDoctors.enumTabelasDoctors.Clinica, ClasseDataAccess.enumDataBaseType.Btrieve, Nothing) Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Errors while closing are swallowed and dbClinica is kept, so the next data call reopens
        ''' the table only if Table.IsOpen reports False.
        ''' </summary>
        Public Shared Sub FechaArquivos()
            Try
                If Not dbClinica Is Nothing Then dbClinica.CloseTable()
            Catch ex As Exception

            End Try
        End Sub

    End Class

End Namespace

' Reads the server status file SERVIDOR.INF from the given system directory into the shared
' InfoServidor record and derives the in-use users from it. TNet is the file's single fixed-layout
' record: a header, then Maximo TNetEstacao station slots, then a checksum. UsuariosAtivos calls
' ObtemInfoDOCSERV first, so each call rereads the file and overwrites InfoServidor for every
' other reader.
Imports System.Runtime.InteropServices

Public Class DocServ

    <Serializable(), StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure TNetEstacao
        Dim Ativa As Short
        Dim EmUso As Short
        <VBFixedString(8)> Dim Estacao As String
        <VBFixedString(8)> Dim Usuario As String
        Dim Consultorio As Short
        Dim UsaLicenca As Short
        <VBFixedString(5)> Dim HoraInicio As String
        <VBFixedString(8)> Dim GrupoUsuario As String
    End Structure

    Public Const Maximo As Integer = 100
    <Serializable(), StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Structure TNet
        <VBFixedString(10)> Dim DataHoje As String
        <VBFixedString(8)> Dim Hora As String
        <VBFixedString(20)> Dim NS As String
        <VBFixedString(5)> Dim Versao As String
        <VBFixedString(6)> Dim Modulos As String
        Dim VersaoHome As Short
        Dim EstacoesAtivas As Short
        Dim nstations As Short
        Dim MaxStations As Short
        Dim BackupEmAndamento As Short
        <VBFixedString(1)> Dim CorrecaoEmAndamento As String
        <VBFixedString(1)> Dim VersaoRevenda As String
        Dim NaoPermitirNovosLogins As Short
        Dim UltimoIDEstacao As Short
        ''' <summary>
        ''' VBFixedArray(Maximo - 1) gives indexes 0 to 99, so exactly Maximo slots are stored
        ''' inline in the record.
        ''' </summary>
        <VBFixedArray(Maximo - 1)> Dim VetEstacoes() As TNetEstacao
        Dim CheckSum As Integer
    End Structure

    Public Shared InfoServidor As TNet

    Public Shared Function ObtemInfoDOCSERV(ByVal DiretorioSistema As String) As Boolean
        Dim Arq As Integer

        If Not FileIO.FileSystem.FileExists(DiretorioSistema & "\SERVIDOR.INF") Then Return False
        ' Each station takes 37 bytes (four Shorts at 2 bytes each, plus strings of 8, 8, 5 and
        ' 8), so 100 stations take 3700 bytes. The fields outside the array add up to 69 bytes. A
        ' length of 69 is therefore raised to 3769, while a full length of 3769 is left unchanged.
        Dim Tamanho As Integer = Len(InfoServidor)
        ' Mono's Len leaves out the VBFixedArray field: the stations are then added here.
        If Tamanho < Maximo * Len(New TNetEstacao) Then Tamanho += Maximo * Len(New TNetEstacao)
        Arq = FreeFile()
        ' The outer Try catches a failed FileOpen. The inner Try closes the already opened file
        ' before returning False when the record cannot be read.
        Try
            FileOpen(Arq, DiretorioSistema & "\SERVIDOR.INF", OpenMode.Random, OpenAccess.Read, OpenShare.Shared, Tamanho)
            Try
                FileGet(Arq, InfoServidor, 1)
            Catch Ex As Exception
                FileClose(Arq)
                Return False
            End Try
            FileClose(Arq)
        Catch Ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns Nothing, not an empty list, when the file is missing or unreadable, so callers must
    ''' check for Nothing. Otherwise it lists the user name of each slot whose EmUso is nonzero, in
    ''' slot order and keeping duplicates.
    ''' </summary>
    Public Shared Function UsuariosAtivos(ByVal DiretorioSistema As String) As List(Of String)
        Dim Lista As New List(Of String)
        Dim I As Integer

        If ObtemInfoDOCSERV(DiretorioSistema) Then
            For I = 0 To InfoServidor.VetEstacoes.Length - 1
                If InfoServidor.VetEstacoes(I).EmUso <> 0 Then
                    ' Trim strips the blank padding of the fixed 8-character field.
                    Lista.Add(InfoServidor.VetEstacoes(I).Usuario.Trim)
                End If
            Next
            Return Lista
        Else
            Return Nothing
        End If

    End Function
End Class

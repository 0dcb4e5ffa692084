' Loads and saves the system configuration as one fixed-size binary record, stored as record 1 of
' a random-access file. TConfiguracaoSistema defines the byte layout. Both methods use Len of the
' public Configuracao field as the record length, so the structure must match the file's layout
' exactly. CarregarConfiguracao fills Configuracao, callers read or change its fields, and
' SalvarConfiguracao writes that same field back.
Imports System.Runtime.InteropServices

Public Class ConfiguracaoDoctors

    ''' <summary>
    ''' Pack:=1 together with VBFixedString and fixed-size numeric fields gives every member an
    ''' exact width with no padding between members. Field order and widths alone therefore decide
    ''' each byte offset, and reordering, resizing or inserting a member shifts every later field in
    ''' the file.
    ''' </summary>
    <Serializable(), StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure TConfiguracaoSistema
        <VBFixedString(137)> Public Nada7 As String
        <VBFixedString(50)> Public NomeRevenda As String
        <VBFixedString(50)> Public EnderecoRevenda As String
        <VBFixedString(20)> Public CidadeRevenda As String
        <VBFixedString(2)> Public EstadoRevenda As String
        <VBFixedString(15)> Public FoneRevenda As String
        <VBFixedString(50)> Public NomeSistema As String
        <VBFixedString(8)> Public ApelidoSistema As String
        <VBFixedString(10)> Public VersaoSistema As String
        <VBFixedString(8)> Public DataInstalacao As String
        <VBFixedString(50)> Public NomeCliente As String
        <VBFixedString(117)> Public Nada5 As String
        <VBFixedString(15)> Public NumeroSerie As String
        <VBFixedString(1)> Public SenhaCriptografada As String
        <VBFixedString(90)> Public Nada1 As String
        <VBFixedString(10)> Public SenhaSuperUsuario As String
        <VBFixedString(10)> Public SenhaRevenda As String
        <VBFixedString(10)> Public SenhaProdutora As String
        <VBFixedString(16)> Public Nada4 As String
        ''' <summary>
        ''' Numeric members are stored as raw binary between the fixed-width strings: a Short takes
        ''' 2 bytes and an Integer takes 4, not text.
        ''' </summary>
        Public ControlaAcesso As Short
        <VBFixedString(1)> Public Demo As String
        Public Execucoes As Integer
        <VBFixedString(8)> Public DataUltimoLoginDorreVex As String
        <VBFixedString(1)> Public TipoCliente As String
        <VBFixedString(30)> Public L1Registro As String
        <VBFixedString(30)> Public L2Registro As String
        Public Compartilhar As Short
        Public NaoCompartilharHistoricos As Short
        Public NaoCriarFormatos As Short
        Public NaoAlterarFormatos As Short
        Public NaoAlterarHistoricos As Short
        Public NaoEliminar As Short
        Public ObrigaSenhaAtendente As Short
        Public DesabilitarEliminacaoAtendentes As Short
        Public PermitirAlterarHistoricoMesmoDia As Short
        Public PermitirSomenteDonoAlterarHistorico As Short
        Public ExigirSenhaAlterarAgenda As Short
        Public AtualizarMedicoFicha As Short
        Public LimparRetorno As Short
        Public IdentificarSUPER As Short
        Public RelatorioDesligamentoErrado As Short
        Public AnotarDesbloqueioDiario As Short
        Public NaoPesquisarTodasAgendasVisita As Short
        Public NaoPararPesquisaAgendasVisita As Short
        Public NaoPermitirEsperaTodos As Short
        Public NaoPermitirRelatorioTodos As Short
        <VBFixedString(1)> Public ObrigaControlePermissoes As String
        <VBFixedString(1)> Public TempoAvaliacaoExtendido As String
        <VBFixedString(6)> Public Nada3 As String
        <VBFixedString(1)> Public UsarCredenciais As String
        <VBFixedString(15)> Public CredencialExecucaoUsuario As String
        <VBFixedString(10)> Public CredencialExecucaoSenha As String
        <VBFixedString(1)> Public Nada8 As String
    End Structure

    Public Configuracao As TConfiguracaoSistema

    ''' <summary>
    ''' Reads record 1 into Configuracao, using the structure's length as the record length. Any
    ''' exception, such as a missing file, is discarded and the method returns without signalling
    ''' it, so after a failed FileOpen, Configuracao keeps what it held before.
    ''' </summary>
    Public Sub CarregarConfiguracao(ByVal ArquivoConfiguracao As String)
        ' FreeFile picks a file number that is not currently open, and FileOpen, FileGet and
        ' FileClose all share that number.
        Dim ArquivoId As Integer = FreeFile()

        Try
            FileOpen(ArquivoId, ArquivoConfiguracao, OpenMode.Random, OpenAccess.Read, OpenShare.Shared, Len(Configuracao))
            FileGet(ArquivoId, Configuracao, 1)
            FileClose(ArquivoId)
        Catch E As Exception
            'nada

        End Try
    End Sub

    ''' <summary>
    ''' Writes Configuracao as record 1, which replaces the first Len(Configuracao) bytes of the
    ''' file. Failures are discarded the same way, so a caller cannot tell whether the save
    ''' happened.
    ''' </summary>
    Public Sub SalvarConfiguracao(ByVal ArquivoConfiguracao As String)
        Dim ArquivoId As Integer = FreeFile()
        Try
            FileOpen(ArquivoId, ArquivoConfiguracao, OpenMode.Random, OpenAccess.Write, OpenShare.Shared, Len(Configuracao))
            FilePut(ArquivoId, Configuracao, 1)
            FileClose(ArquivoId)
        Catch E As Exception
            'nada
        End Try
    End Sub

End Class

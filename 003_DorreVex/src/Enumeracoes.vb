Namespace Enumeracoes

    ''' <summary>
    ''' Error codes the remote API handlers leave in LastErrorCode; an exception is 8000, as in the
    ''' other handlers.
    ''' </summary>
    Public Enum eCodigoErroDorreVexAPI
        eException = 8000
        eConversaoDeParametroFalhou = 8001
        eErroAoAbrirBaseDeDadosNecessaria = 8002
    End Enum

End Namespace

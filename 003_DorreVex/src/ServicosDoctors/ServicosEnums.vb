Namespace ServicosDoctors

    ''' <summary>
    ''' Values of ClasseCliente.TipoCliente (1 total, 2 geral, 3 revenda, 4 degustação, as the
    ''' cTipoCliente* constants of cmdDadosCALROLIA give them).
    ''' </summary>
    Public Enum eTipoClienteDorreVex
        AcessoTotalDorreVex = 1
        Revenda = 3
        Degustacao = 4
    End Enum

    Partial Public Class ClasseResultado

        ''' <summary>
        ''' Values of Status; 0 is the success value the other callers test (cTudoOk, Status = 0).
        ''' </summary>
        Public Enum eStatus
            OK = 0
        End Enum

    End Class

End Namespace

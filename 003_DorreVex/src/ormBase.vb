Public Class ormBase

    ''' <summary>
    ''' Verifica se o campo do tipo Data está vázio, para assim poderá mandar salvar no Banco de dados. Pois caso contrário a procedure não salva na tabela 
    ''' e nem retorna mensagem.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Function isMinDate(ByVal data As Date) As Boolean
        ' Date.MinValue marks an empty date, and the ORM constructors store it as "".
        Return IIf(data.Equals(Date.MinValue), True, False)
    End Function

End Class

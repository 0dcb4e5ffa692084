''' <summary>
''' Base class giving derived models a check for dates left at Date.MinValue.
''' </summary>
Public Class mdlBase
    Protected Function isMinDate(ByVal data As Date) As Boolean
        Return IIf(data.Equals(Date.MinValue), True, False)
    End Function
End Class

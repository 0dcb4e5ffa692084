Imports DorreVex.CALROLIA.Model

''' <summary>
''' Declares no members, so it offers only what System.Object provides.
''' </summary>
Public Class dalEspera
End Class

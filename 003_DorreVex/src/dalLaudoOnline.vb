Imports DorreVex.CALROLIA.Model

''' <summary>
''' Declares no members, so instances carry only System.Object behaviour.
''' </summary>
Public Class dalLaudoOnline
End Class

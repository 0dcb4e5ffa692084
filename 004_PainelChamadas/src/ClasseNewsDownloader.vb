' A WebClient whose requests get a Timeout in milliseconds: 10000 by default, or the given seconds
' times 1000, applied in GetWebRequest to each created request.
Imports System.Net

Public Class ClasseNewsDownloader
    Inherits WebClient

    Public Property Timeout As Integer

    Public Sub New()
        MyClass.Timeout = 10000
    End Sub

    Public Sub New(timeoutSegundos As Integer)
        MyClass.Timeout = timeoutSegundos * 1000
    End Sub

    Protected Overrides Function GetWebRequest(address As Uri) As WebRequest
        Dim request = MyBase.GetWebRequest(address)
        If request IsNot Nothing Then
            request.Timeout = MyClass.Timeout
        End If
        Return request
    End Function
End Class

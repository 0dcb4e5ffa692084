Imports System

Namespace Utils
''' <summary>
''' It adds only one private member, so its public behavior is whatever
''' AgendamentoOnline.AgOnlineErros supplies.
''' </summary>
Public Class utilErrosDoctors
   Inherits AgendamentoOnline.AgOnlineErros

   Private Shared Function test() As Boolean
      Return True
   End Function
End Class
End Namespace

' Declares a class that only inherits AgOnlineKeys and adds nothing.
Option Explicit On

Imports DoctorsOffice.Util.AgendamentoOnline

Namespace Utils

Public Class utilCalroliaKeys
    Inherits AgOnlineKeys

End Class

End Namespace

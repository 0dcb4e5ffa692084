' Stand-in for CefSharp's Cef and CefSettings (the Chromium Embedded Framework wrapper).
' No Chromium is here: Initialize/Shutdown only keep the process-wide state the callers check,
' and the version strings name this stand-in.
Namespace CefSharp

    Public Class CefSettings
    End Class

    Public NotInheritable Class Cef

        Private Shared m_Initialized As Boolean

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property IsInitialized As Boolean
            Get
                Return m_Initialized
            End Get
        End Property

        Public Shared Function Initialize(settings As CefSettings) As Boolean
            If m_Initialized Then
                Throw New InvalidOperationException("Cef can only be initialized once per process.")
            End If
            m_Initialized = True
            Return True
        End Function

        Public Shared Sub Shutdown()
            m_Initialized = False
        End Sub

        Public Shared ReadOnly Property CefSharpVersion As String
            Get
                Return GetType(Cef).Assembly.GetName().Version.ToString() & " (stand-in)"
            End Get
        End Property

        Public Shared ReadOnly Property CefVersion As String
            Get
                Return "none (stand-in, no CEF)"
            End Get
        End Property

        Public Shared ReadOnly Property ChromiumVersion As String
            Get
                Return "none (stand-in, no Chromium)"
            End Get
        End Property

    End Class

End Namespace

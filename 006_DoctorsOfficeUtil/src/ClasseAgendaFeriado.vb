''' <summary>
''' Holds three string values, a description, a national flag and a date, each behind a property
''' that stores and returns its backing field unchanged, with no validation or conversion; an unset
''' property returns Nothing.
''' </summary>
Public Class ClasseAgendaFeriado
    Private m_Descricao As String
    Private m_Nacional As String
    Private m_Data As String

    Public Property Descricao() As String
        Get
            Return m_Descricao
        End Get
        Set(ByVal Value As String)
            m_Descricao = Value
        End Set
    End Property
    Public Property Nacional() As String
        Get
            Return m_Nacional
        End Get
        Set(ByVal Value As String)
            m_Nacional = Value
        End Set
    End Property

    Public Property Data() As String
        Get
            Return m_Data
        End Get
        Set(ByVal Value As String)
            m_Data = Value
        End Set
    End Property

End Class

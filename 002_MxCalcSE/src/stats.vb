''' <summary>
''' Holds two strings, make and model, set by the constructor and exposed as read-write properties.
''' The constructor's parameters have no declared type, so its arguments are converted to String
''' when stored.
''' </summary>
Public Class stats
    Dim m_make As String
    Dim m_model As String
    Dim i As Integer
    Sub New(ByVal make, ByVal model)

        m_make = make
        m_model = model
    End Sub
    Public Property make() As String
        Get
            Return m_make
        End Get
        Set(ByVal Value As String)
            m_make = Value
        End Set
    End Property

    Public Property model() As String
        Get
            Return m_model
        End Get
        Set(ByVal Value As String)
            m_model = Value
        End Set
    End Property

End Class

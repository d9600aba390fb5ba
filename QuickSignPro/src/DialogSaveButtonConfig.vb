''' <summary>
''' Asks for the name a button configuration is saved under.
''' </summary>
Public Class DialogSaveButtonConfig

    Public Property ConfigurationName() As String
        Get
            Return tbConfigurationName.Text
        End Get
        Set(ByVal value As String)
            tbConfigurationName.Text = value
        End Set
    End Property
End Class

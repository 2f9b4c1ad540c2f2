''' <summary>
''' Keeps a BodySection behind a read-write property, creating a new one in the constructor so it is
''' set before any caller reads it.
''' </summary>
Public Class UPS
    Private _EncryptionData As EncryptionSection
    Private _BodySection As BodySection

    Public Property BodySection() As BodySection
        Set(ByVal value As BodySection)
            _BodySection = value
        End Set
        Get
            Return _BodySection
        End Get
    End Property

    Public Sub New()
        Me._BodySection = New BodySection()
    End Sub

End Class

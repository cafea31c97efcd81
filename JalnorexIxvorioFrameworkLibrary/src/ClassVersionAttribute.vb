Namespace Attribute
    ''' <summary>
    ''' Marks a class with its version, read back by reflection.
    ''' </summary>
    Public Class ClassVersionAttribute
        Inherits System.Attribute

        Private m_Version As String

        Public Sub New(ByVal version As String)
            m_Version = version
        End Sub

        Public ReadOnly Property Version() As String
            Get
                Return m_Version
            End Get
        End Property
    End Class
End Namespace

' Stand-in for Deklarit.Utils.ResourceManager of the Deklarit runtime: the messages that the
' adapters format into their exceptions, in this project's own wording.
Imports System.Collections.Generic
Imports System.Globalization

Namespace Deklarit.Utils

    Public NotInheritable Class ResourceManager
        Inherits System.Resources.ResourceManager

        Private Shared ReadOnly messages As New Dictionary(Of String, String) From {
            {"inex", "The {0} does not exist."},
            {"nulldset", "The data set is missing."},
            {"del", "The row cannot be deleted: {0} rows still refer to it."},
            {"lock", "The {0} is locked by another transaction."},
            {"waschg", "The {0} was changed by another user since it was read."},
            {"refinterror", "A referenced row does not exist."}}

        Private Shared ReadOnly m_Instance As New ResourceManager()

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Instance() As System.Resources.ResourceManager
            Get
                Return m_Instance
            End Get
        End Property

        ''' <summary>
        ''' The culture is ignored, unlike System.Resources.ResourceManager, which looks the name up
        ''' in that culture's resources.
        ''' </summary>
        Public Overrides Function GetString(ByVal name As String, ByVal culture As CultureInfo) As String
            Dim text As String = Nothing
            messages.TryGetValue(name, text)
            Return text
        End Function
    End Class

End Namespace

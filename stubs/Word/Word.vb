' Stand-in for the Word program and its interop assembly (no interop package is served): a
' document holds the text put into its range and gives it back unchanged; no spelling is checked.
Namespace Microsoft.Office.Interop.Word

    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property Documents As New Documents

        Public Sub Quit()
            Documents.Clear()
        End Sub
    End Class

    Public Class Documents
        Private ReadOnly m_Docs As New System.Collections.Generic.List(Of Document)

        Public Function Add() As Document
            Dim doc As New Document(Me)
            m_Docs.Add(doc)
            Return doc
        End Function

        Friend Sub Remove(ByVal doc As Document)
            m_Docs.Remove(doc)
        End Sub

        Friend Sub Clear()
            m_Docs.Clear()
        End Sub
    End Class

    Public Class Document
        Private ReadOnly m_Owner As Documents
        Private ReadOnly m_Range As New Range

        Friend Sub New(ByVal owner As Documents)
            m_Owner = owner
        End Sub

        Public Function Range() As Range
            Return m_Range
        End Function

        Public Sub Activate()
        End Sub

        Public Sub CheckSpelling()
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            m_Owner.Remove(Me)
        End Sub
    End Class

    Public Class Range
        Public Property Text As String = ""
    End Class
End Namespace

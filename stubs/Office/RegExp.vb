' Stand-in for the VBScript regular expression object that the add-ins create with
' CreateObject("VBScript.RegExp"): only the members they call, over System.Text.RegularExpressions.
Imports System.Text.RegularExpressions

Namespace Global.VBScript

    ''' <summary>
    ''' Each Test or Execute builds a fresh .NET Regex from Pattern and IgnoreCase and copies the
    ''' matches into plain objects.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True), System.Runtime.InteropServices.ProgId("VBScript.RegExp")>
    Public Class RegExp
        Public Property Pattern As String = ""
        Public Property [Global] As Boolean
        Public Property IgnoreCase As Boolean

        Private Function Make() As Regex
            ' The .NET engine parses the pattern, and it accepts constructs that VBScript rejects,
            ' such as lookbehind.
            Return New Regex(Pattern, If(IgnoreCase, RegexOptions.IgnoreCase, RegexOptions.None))
        End Function

        Public Function Test(ByVal sourceString As String) As Boolean
            Return Make().IsMatch(sourceString)
        End Function

        ''' <summary>All matches when Global is set, otherwise the first one only.</summary>
        Public Function Execute(ByVal sourceString As String) As MatchCollection
            Dim found As New List(Of Match)
            For Each m As System.Text.RegularExpressions.Match In Make().Matches(sourceString)
                found.Add(New Match(m))
                If Not [Global] Then Exit For
            Next
            Return New MatchCollection(found)
        End Function
    End Class

    Public Class MatchCollection
        Implements IEnumerable
        Private ReadOnly m_list As List(Of Match)

        Friend Sub New(ByVal list As List(Of Match))
            m_list = list
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Match
            Get
                Return m_list(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_list.GetEnumerator()
        End Function
    End Class

    Public Class Match
        Public ReadOnly Property Value As String
        Public ReadOnly Property FirstIndex As Integer
        Public ReadOnly Property Length As Integer
        ''' <summary>The groups' texts, from group 1 on; a group that took no part gives "".</summary>
        Public ReadOnly Property SubMatches As List(Of String)

        Friend Sub New(ByVal m As System.Text.RegularExpressions.Match)
            Value = m.Value : FirstIndex = m.Index : Length = m.Length
            SubMatches = m.Groups.Cast(Of Group)().Skip(1).Select(Function(g) g.Value).ToList()
        End Sub
    End Class

End Namespace

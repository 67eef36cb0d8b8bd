' Stand-in for the Office host's shared object model (Microsoft.Office.Core): the ribbon interfaces,
' the enums and the command bars the add-ins call, as plain in-memory objects.
Namespace Global.Microsoft.Office.Core

    ''' <summary>The add-in's ribbon: the host asks it for its ribbon XML.</summary>
    Public Interface IRibbonExtensibility
        Function GetCustomUI(ByVal RibbonID As String) As String
    End Interface

    ''' <summary>The host's ribbon, handed to the onLoad callback.</summary>
    Public Interface IRibbonUI
    End Interface

    ''' <summary>The ribbon control handed to a callback; Id is the id from the ribbon XML.</summary>
    Public Interface IRibbonControl
        ReadOnly Property Id As String
    End Interface

    Public Enum MsoShapeType
        msoComment = 4
        msoGroup = 6
        msoTextBox = 17
    End Enum

    Public Enum MsoTriState
        msoFalse = 0
        msoTrue = -1
    End Enum

    ''' <summary>
    ''' The host's command bars. The owning Application registers in Commands what each built-in
    ''' command id does; FindControl(, id) gives a control that runs it, or Nothing for an id not
    ''' registered.
    ''' </summary>
    Public Class CommandBars
        Public ReadOnly Commands As New Generic.Dictionary(Of Integer, Action)

        Public Function FindControl(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing) As CommandBarControl
            If Id Is Nothing OrElse Not Commands.ContainsKey(CInt(Id)) Then Return Nothing
            Return New CommandBarControl(CInt(Id), Commands(CInt(Id)))
        End Function
    End Class

    Public Class CommandBarControl
        Private ReadOnly m_action As Action
        Public ReadOnly Property Id As Integer

        Public Sub New(ByVal id As Integer, ByVal action As Action)
            Me.Id = id
            m_action = action
        End Sub

        Public Sub Execute()
            m_action()
        End Sub
    End Class

End Namespace

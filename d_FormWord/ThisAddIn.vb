''' <summary>
''' The add-in as Word loads it: holds the host application, starts welsaVan for Word and hands
''' out the ribbon.
''' </summary>
Public Class ThisAddIn

    Public Property Application As Microsoft.Office.Interop.Word.Application

    Public Sub New(ByVal application As Microsoft.Office.Interop.Word.Application)
        Me.Application = application
    End Sub

    Public Sub ThisAddIn_Startup()
        Globals.ThisAddIn = Me
        welsaVan.Utility.GetInstance.Initialize(welsaVan.Utility.APPNAME_WORD)
    End Sub

    Public Function CreateRibbonExtensibilityObject() As Microsoft.Office.Core.IRibbonExtensibility
        Return New Ribbon
    End Function

End Class

''' <summary>
''' The add-in's shared objects, reachable from every class.
''' </summary>
Friend NotInheritable Class Globals
    Friend Shared Property ThisAddIn As ThisAddIn
End Class

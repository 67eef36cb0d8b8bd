' Supplies the ribbon definition for the Word add-in and routes ribbon button clicks to its tools.
' GetCustomUI reads the ribbon XML from an embedded resource, and Ribbon_Load keeps the ribbon
' interface and resets the shared tables. ribbon_onAction then picks a tool by control Id. A state
' value marks a tool as running, so further clicks are ignored until it returns to idle, and most
' tools first pass a trial license check. Each tool runs synchronously inside the click handler,
' usually as a modal dialog.
Imports System.Reflection
Imports Office = Microsoft.Office.Core

''' <summary>
''' COM visibility lets Office call the IRibbonExtensibility method and the callbacks of this class.
''' </summary>
<Runtime.InteropServices.ComVisible(True)> _
Public Class Ribbon
    Implements Office.IRibbonExtensibility

    Private m_oUtility As welsaVan.Utility = welsaVan.Utility.GetInstance

    Private m_oRibbon As Office.IRibbonUI
    ''' <summary>
    ''' Shared across all instances; Ribbon_Load sets it to 0.
    ''' </summary>
    Public Shared DGridCount As Integer

    ''' <summary>
    ''' A bound of 100 gives 101 elements, indexes 0 to 100, while Ribbon_Load resets only indexes 0
    ''' to 99.
    ''' </summary>
    Public Shared CheckBox(100) As Boolean
    Public Shared Fontnametbl(100) As String
    Public Shared Colortbl(100) As Drawing.Color
    Public Shared ColorNotbl(100) As Integer

    ''' <summary>
    ''' Nonzero while a tool is running. It holds one of the EXE_NUM constants below, which only
    ''' mark which tool is active.
    ''' </summary>
    Private m_Execute As Integer = EXE_NUM_IDLE
    Private Property _Execute() As Integer
        Set(ByVal value As Integer)
            m_Execute = value
        End Set
        Get
            Return m_Execute
        End Get
    End Property

    ''' <summary>
    ''' Compared with the assembly's manifest resource names while ignoring case, so it must match
    ''' the embedded file's full resource name.
    ''' </summary>
    Private Const XML_RIBBON As String = "d_FormWord.Ribbon.xml"
    Private Const EXE_NUM_IDLE As Integer = 0
    Private Const EXE_NUM_VERSION As Integer = 1
    Private Const EXE_NUM_SELECT_SETTING As Integer = 2
    Private Const EXE_NUM_FONT_CHECK As Integer = 3
    Private Const EXE_NUM_FONT_CHECK_ALL As Integer = 4
    Private Const EXE_NUM_PAGE_CHECK As Integer = 5
    Private Const EXE_NUM_REVISION_CHECK As Integer = 6
    Private Const EXE_NUM_SETUP As Integer = 7
    Private Const EXE_NUM_PROPERTY As Integer = 8
    Private Const EXE_NUM_FONT_CHECK2 As Integer = 9
    Private Const EXE_NUM_CONVERT As Integer = 10
    Private Const EXE_NUM_HIGHLIGHTCLEAR As Integer = 11
    Private Const EXE_NUM_PAGE_CHECK2 As Integer = 12

#Region "Ribbon Callbacks"
    ''' <summary>
    ''' ribbonID is ignored, so the same XML is returned for every ribbon requested; the result is
    ''' Nothing if the resource is not found.
    ''' </summary>
    Public Function GetCustomUI(ByVal ribbonID As String) As String _
    Implements Office.IRibbonExtensibility.GetCustomUI
        Return GetResourceText(XML_RIBBON)
    End Function

    Public Sub Ribbon_Load(ByVal ribbonUI As Office.IRibbonUI)
        Dim i As Integer
        Me.m_oRibbon = ribbonUI

        ' Clears the count and entries 0 to 99 of the shared tables each time the ribbon loads.
        DGridCount = 0
        For i = 0 To 99
            Colortbl(i) = Drawing.Color.Empty
            ColorNotbl(i) = 0
            Fontnametbl(i) = String.Empty
        Next

    End Sub

    Public Sub ribbon_onAction(ByVal control As Office.IRibbonControl)

        Try
            ' A click that arrives while another tool is still marked as running is dropped, not
            ' queued.
            If Me._Execute <> Ribbon.EXE_NUM_IDLE Then
                Exit Sub
            End If

            Select Case control.Id
                Case "VersionBtn"
                    Me._Execute = Ribbon.EXE_NUM_VERSION
                    Dim oVerForm As New welsaVan.VersionForm
                    oVerForm.ShowDialog()
                    oVerForm.Dispose()


                Case "SelectForm"
                    ' When isTrialLimit returns False, the license error is shown and the handler
                    ' exits before _Execute changes, so the state stays idle. VersionBtn is the
                    ' only case without this check.
                    If Me.m_oUtility.isTrialLimit = False Then
                        Me.m_oUtility.LicenseError()
                        Exit Sub
                    End If
                    Me._Execute = Ribbon.EXE_NUM_SELECT_SETTING
                    Dim oSelectForm As New welsaVan.SelectForm
                    oSelectForm.ShowDialog()
                    oSelectForm.Dispose()


                Case "FontChkBtn"
                    If Me.m_oUtility.isTrialLimit = False Then
                        Me.m_oUtility.LicenseError()
                        Exit Sub
                    End If
                    Me._Execute = Ribbon.EXE_NUM_FONT_CHECK
                    ' FontCheck takes 1 here and 2 for AllFontChkBtn; the two buttons differ only
                    ' in this argument.
                    Dim oFontCheck As New FontCheck(1)

                    oFontCheck.FontCheckControl()
                    oFontCheck.Dispose()


                Case "AllFontChkBtn"
                    If Me.m_oUtility.isTrialLimit = False Then
                        Me.m_oUtility.LicenseError()
                        Exit Sub
                    End If
                    Me._Execute = Ribbon.EXE_NUM_FONT_CHECK_ALL
                    Dim oFontCheck As New FontCheck(2)

                    oFontCheck.FontCheckControl()
                    oFontCheck.Dispose()


                Case "PageChkBtn"
                    If Me.m_oUtility.isTrialLimit = False Then
                        Me.m_oUtility.LicenseError()
                        Exit Sub
                    End If
                    Me._Execute = Ribbon.EXE_NUM_PAGE_CHECK
                    Dim oPageCheck As New PageCheck

                    oPageCheck.Execute()
                    oPageCheck.Dispose()

                Case "PageChk2Btn"
                    If Me.m_oUtility.isTrialLimit = False Then
                        Me.m_oUtility.LicenseError()
                        Exit Sub
                    End If
                    Me._Execute = EXE_NUM_PAGE_CHECK2
                    Dim oPageCheck As New PagechkWord

                    oPageCheck.PagechkWordControl()
                    oPageCheck.Dispose()

                Case "SettingBtn"
                    If Me.m_oUtility.isTrialLimit = False Then
                        Me.m_oUtility.LicenseError()
                        Exit Sub
                    End If
                    Me._Execute = Ribbon.EXE_NUM_SETUP
                    Dim oSetupForm As New welsaVan.SetUpForm
                    oSetupForm.ShowDialog()
                    oSetupForm.Dispose()


                Case "HistoryChkBtn"
                    If Me.m_oUtility.isTrialLimit = False Then
                        Me.m_oUtility.LicenseError()
                        Exit Sub
                    End If
                    Me._Execute = Ribbon.EXE_NUM_REVISION_CHECK
                    Dim oHistoryChk As New RevisionCheck

                    oHistoryChk.RevisionCheckControl()
                    oHistoryChk.Dispose()

                Case "PropertyBtn"
                    If Me.m_oUtility.isTrialLimit = False Then
                        Me.m_oUtility.LicenseError()
                        Exit Sub
                    End If

                    ' With no document open nothing happens, and the state stays idle.
                    If Globals.ThisAddIn.Application.Documents.Count < 1 Then
                    Else
                        Me._Execute = Ribbon.EXE_NUM_PROPERTY
                        ' Executes the built-in command bar control found with Id 750.
                        Globals.ThisAddIn.Application.CommandBars.FindControl(, 750).Execute()
                    End If

                Case "FontChk2Btn"
                    If Me.m_oUtility.isTrialLimit = False Then
                        Me.m_oUtility.LicenseError()
                        Exit Sub
                    End If
                    Me._Execute = Ribbon.EXE_NUM_FONT_CHECK2
                    Dim oFontChkWord As New FontchkWord

                    oFontChkWord.FontchkWordControl()

                Case "HighlightClear"
                    If Me.m_oUtility.isTrialLimit = False Then
                        Me.m_oUtility.LicenseError()
                        Exit Sub
                    End If
                    ' With no document open there is nothing to clear, as for PropertyBtn.
                    If Globals.ThisAddIn.Application.Documents.Count < 1 Then Exit Sub
                    If MsgBoxResult.No = MsgBox("蛍光ペンを全てクリアしますか？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "蛍光ペンクリア") Then
                        Exit Sub
                    End If
                    Me._Execute = Ribbon.EXE_NUM_HIGHLIGHTCLEAR
                    ' This FontCheck, built with 2, serves only to call ClearHighlight, and its
                    ' document is assigned directly.
                    Dim oFontchk As New FontCheck(2)
                    oFontchk.m_oDoc = Globals.ThisAddIn.Application.ActiveDocument

                    oFontchk.ClearHighlight()

                Case "ConvertTextBtn"
                    If Me.m_oUtility.isTrialLimit = False Then
                        Me.m_oUtility.LicenseError()
                        Exit Sub
                    End If
                    Me._Execute = Ribbon.EXE_NUM_CONVERT
                    Dim oTextConvert As New TextConvert

                    oTextConvert.ShowDialog()
                    oTextConvert.Dispose()

                ' Unknown Ids leave the state idle.
                Case Else
                    Me._Execute = Ribbon.EXE_NUM_IDLE
            End Select

            ' Returns to idle after a normal finish. The Finally block repeats this, so an
            ' exception or an Exit Sub inside Try also leaves the handler idle.
            If Me._Execute <> Ribbon.EXE_NUM_IDLE Then
                Me._Execute = Ribbon.EXE_NUM_IDLE
            End If

        Catch oExcept As Exception
            ' Rethrown to Office, after the Finally block has reset the state.
            Throw oExcept
        Finally
            If Me._Execute <> Ribbon.EXE_NUM_IDLE Then
                Me._Execute = Ribbon.EXE_NUM_IDLE
            End If
        End Try

    End Sub

    Public Function LoadImage(ByVal imageName As String) As System.Drawing.Bitmap
        ' imageName is not used. Every image request returns a new copy of the same icon; the
        ' bitmap it is copied from is released.
        Using icon As System.Drawing.Bitmap = My.Resources.Resources.welsaVan.ToBitmap
            Return New System.Drawing.Bitmap(icon)
        End Using
    End Function
#End Region

#Region "Helpers"
    ''' <summary>
    ''' Returns the full text of the first manifest resource whose name matches while ignoring case,
    ''' or Nothing when none matches. Disposing the reader also closes the resource stream.
    ''' </summary>
    Private Shared Function GetResourceText(ByVal resourceName As String) As String
        Dim asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim resourceNames() As String = asm.GetManifestResourceNames()
        Dim i As Integer
        For i = 0 To resourceNames.Length - 1
            If String.Compare(resourceName, resourceNames(i), StringComparison.OrdinalIgnoreCase) = 0 Then
                Using resourceReader As IO.StreamReader = New IO.StreamReader(asm.GetManifestResourceStream(resourceNames(i)))
                    If resourceReader IsNot Nothing Then
                        Return resourceReader.ReadToEnd()
                    End If
                End Using
            End If
        Next
        Return Nothing
    End Function
#End Region

End Class

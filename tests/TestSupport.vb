Imports System.IO
Imports System.Data.SqlServerCe
Imports System.Reflection
Imports Microsoft.Win32

''' <summary>
''' Shared start for the tests: a fresh settings file and user key, made the way the host example's
''' installer step makes them, then welsaVan's own start.
''' </summary>
Public Module TestSupport
    ' Mirrors welsaVan's My.Resources.RKEYNAME (Friend there).
    Public Const RKEYNAME As String = "SOFTWARE\lorroVan\welsaVan Pro"

    Public ReadOnly Property LocalSettingsFile As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "lorroVan", "welsaVan Pro", "settings.sdf")
        End Get
    End Property

    ''' <summary>Runs one statement with @p0, @p1 ... on the local settings file.</summary>
    Public Sub Exec(ByVal sql As String, ByVal ParamArray values As Object())
        Using conn As New SqlCeConnection With {.ConnectionString = "Data Source=" & LocalSettingsFile & ";"}
            conn.Open()
            Dim cmd As New SqlCeCommand With {.Connection = conn, .CommandText = sql}
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Empty local settings file and no user choices, as on a new machine; then Utility's start.</summary>
    Public Sub FreshStart(ByVal appName As String)
        If File.Exists(LocalSettingsFile) Then File.Delete(LocalSettingsFile)
        Registry.CurrentUser.DeleteSubKeyTree(RKEYNAME, False)
        OfficeHost.Program.Install()
        ' Excel and Word each load welsaVan in a process of their own; the tests run both in one, so
        ' the paper list starts empty again, as in a new host process.
        GetType(welsaVan.Utility).GetProperty("m_PaperSize", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(welsaVan.Utility.GetInstance, Nothing)
        welsaVan.Utility.GetInstance.Initialize(appName)
    End Sub
End Module

''' <summary>
''' Answers the dialogs a job opens, as a user would: a timer on the job's thread finds the newest
''' visible form and takes the next answer, either the text of the button to click or an action on
''' the form. It keeps the text of every dialog it met; a dialog met with no answer left is closed
''' and kept as "UNANSWERED: ...".
''' </summary>
Public Class DialogAnswerer
    Implements IDisposable

    Private ReadOnly m_Answers As Queue(Of Object)
    Private ReadOnly m_Timer As New Timer With {.Interval = 150}
    Private m_Busy As Boolean
    Public ReadOnly Seen As New List(Of String)

    Public Sub New(ByVal ParamArray answers As Object())
        m_Answers = New Queue(Of Object)(answers)
        AddHandler m_Timer.Tick, AddressOf Answer
        m_Timer.Start()
    End Sub

    ''' <summary>A MessageBox's text, else the form's title.</summary>
    Public Shared Function TextOf(ByVal f As Form) As String
        Dim fi As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        Return If(fi Is Nothing, f.Text, CStr(fi.GetValue(f)))
    End Function

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        ' The progress window is no question; an answer runs after the tick, because Mono fires no
        ' further tick while a tick's handler waits in a dialog that the answer opened.
        Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible)
        If m_Busy OrElse f Is Nothing OrElse TypeOf f Is welsaVan.ProgressDialog Then Exit Sub
        If m_Answers.Count = 0 Then
            If Not f.Modal Then Exit Sub
            Seen.Add("UNANSWERED: " & TextOf(f))
            f.Close()
            Exit Sub
        End If
        Seen.Add(TextOf(f))
        Dim a As Object = m_Answers.Dequeue()
        m_Busy = True
        f.BeginInvoke(Sub()
                          m_Busy = False
                          If TypeOf a Is Action(Of Form) Then
                              CType(a, Action(Of Form))(f)
                          Else
                              Dim b As Button = FindButton(f, CStr(a))
                              If b Is Nothing Then Throw New InvalidOperationException("no button " & CStr(a) & " on " & TextOf(f))
                              b.PerformClick()
                          End If
                      End Sub)
    End Sub

    Private Shared Function FindButton(ByVal parent As Control, ByVal text As String) As Button
        For Each c As Control In parent.Controls
            If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = text Then Return CType(c, Button)
            Dim inner As Button = FindButton(c, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Stop()
        m_Timer.Dispose()
    End Sub
End Class

' Wraps a SQL Server Compact database file. The constructor fixes the file path and fails if the
' file is absent. GetConnection builds an unopened connection from that path plus the stored
' password settings. GetCommand opens such a connection and returns a command bound to it, which
' callers must later pass to CloseConnection. IsEnable opens and closes a connection only to
' report whether the database can be reached.
Option Explicit On

Imports System.Data.SqlServerCe

''' <summary>
''' データアクセスクラス
''' </summary>
''' <remarks></remarks>
Friend Class DataAccess
    '------------------------------
    ' プロパティ
    '------------------------------
    ' データベースファイル
    Private m_strConnectionFile As String
    Public ReadOnly Property _strConnectionFile() As String
        Get
            Return Me.m_strConnectionFile
        End Get
    End Property
    ' コネクションのパスワード
    Private m_strConnectionPass As String

    '------------------------------
    ' コンストラクタ
    '------------------------------
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Sub New(ByVal strConnectionFile As String)
        ' 初期化
        m_strConnectionFile = String.Empty
        ' GetConnectionString appends this after the Data Source part, so it must stay a
        ' semicolon-terminated list of key=value pairs.
        m_strConnectionPass = "Password=YOUR_DB_PASSWORD;Persist Security Info=True;"

        ' コネクションファイル指定がない場合はデフォルトファイル
        If "" <> strConnectionFile Then
            Me.m_strConnectionFile = strConnectionFile
        End If

        ' コネクションファイルなし
        If "" = Dir(Me.m_strConnectionFile, FileAttribute.Hidden Or FileAttribute.System) Then
            Throw New Exception("DB file is not found")
        End If

    End Sub

#Region "プロパティメソッド"

    ''' <summary>
    ''' コマンド設定設定を行う。
    ''' </summary>
    ''' <returns>SqlCeCommand</returns>
    ''' <remarks></remarks>
    Public Function GetCommand() As SqlCeCommand

        'SQLCeコマンドオブジェクト生成
        Dim SqlCeCmd As New SqlCeCommand
        Dim SqlCeConn As New SqlCeConnection

        ' The opened connection belongs to the returned command until CloseConnection releases it.
        Try
            'SQLCeオープン
            SqlCeConn = GetConnection()
            SqlCeConn.Open()

            SqlCeCmd.Connection = SqlCeConn
            Return SqlCeCmd

        Catch exp As Exception

            ' Both objects are disposed before the exception is passed up, so a failed open leaves
            ' nothing behind.
            MessageBox.Show("DataAcces 73 " & exp.Message)
            SqlCeConn.Dispose()
            SqlCeCmd.Dispose()
            Throw exp

        Finally

        End Try
    End Function

    ''' <summary>
    ''' SQLCeに対する処理後対応
    ''' </summary>
    ''' <param name="Cmd">SQLCommand</param>
    ''' <remarks></remarks>
    Public Sub CloseConnection(ByVal Cmd As SqlCeCommand)

        ' Only the connection is released; the command object is left to the caller.
        Try
            Cmd.Connection.Close()
            Cmd.Connection.Dispose()
            Cmd.Connection = Nothing

        Catch exp As Exception
            MessageBox.Show("DataAcces 102 " & exp.Message)
            Throw exp
        End Try

    End Sub
    ''' <summary>
    ''' コネクション接続文字列を取得
    ''' </summary>
    ''' <returns>コネクション接続文字列</returns>
    ''' <remarks></remarks>
    Private Function GetConnectionString() As String
        ' For example, a path of C:\db\a.sdf gives "Data Source=C:\db\a.sdf;" followed by the
        ' password part.
        Return "Data Source=" & Me.m_strConnectionFile & ";" & Me.m_strConnectionPass
    End Function

    ''' <summary>
    ''' コネクションクラスに接続文字列を設定して返す
    ''' </summary>
    ''' <returns>コネクションクラス</returns>
    ''' <remarks></remarks>
    Public Function GetConnection() As SqlCeConnection
        ' 宣言
        Dim sqlConnection As New SqlCeConnection

        Try
            ' 接続文字列を設定する
            sqlConnection.ConnectionString = Me.GetConnectionString()

            Return sqlConnection
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' データベースの接続が可能かを確認する
    ''' </summary>
    ''' <returns>True:接続可能
    '''          False    接続不可能</returns>
    ''' <remarks></remarks>
    Public Function IsEnable() As Boolean
        ' 宣言
        Dim bolReturn As Boolean = True
        'SQLCeコマンドオブジェクト生成
        Dim SqlCeCmd As New SqlCeCommand
        Dim SqlCeConn As New SqlCeConnection

        ' Any failure while building or opening the connection yields False instead of an
        ' exception.
        Try
            'SQLCeオープン
            SqlCeConn = GetConnection()
            SqlCeConn.Open()

        Catch exp As Exception
            bolReturn = False
        Finally
            ' This runs on both paths, so the probe connection never stays open.
            SqlCeConn.Close()
            SqlCeConn.Dispose()
            IsEnable = bolReturn
        End Try

    End Function

#End Region

End Class

''' <summary>
''' ページ設定(余白 cm)。_strXxx は SQL に書く値で、未設定なら null、設定済みなら "." 区切りの数値。
''' </summary>
Public Class PrintSetting
    ''' <summary>
    ''' Each margin starts as Nothing. It becomes set only through its property setter, and no
    ''' member here can return it to Nothing.
    ''' </summary>
    Private m_Top, m_Bottom, m_Left, m_Right, m_Header, m_Footer As Double?

    ''' <summary>
    ''' Leaves all six margins unset, so every _strXxx property returns "null" until its margin is
    ''' assigned.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Property _Top As Double
        Get
            ' GetValueOrDefault gives 0 for an unset margin, so this getter cannot tell an unset
            ' margin from an explicit 0; _strTop can.
            Return m_Top.GetValueOrDefault()
        End Get
        Set(ByVal value As Double)
            ' Assigning any Double, 0 included, marks the margin as set from then on.
            m_Top = value
        End Set
    End Property

    Public Property _Bottom As Double
        Get
            Return m_Bottom.GetValueOrDefault()
        End Get
        Set(ByVal value As Double)
            m_Bottom = value
        End Set
    End Property

    Public Property _Left As Double
        Get
            Return m_Left.GetValueOrDefault()
        End Get
        Set(ByVal value As Double)
            m_Left = value
        End Set
    End Property

    Public Property _Right As Double
        Get
            Return m_Right.GetValueOrDefault()
        End Get
        Set(ByVal value As Double)
            m_Right = value
        End Set
    End Property

    Public Property _Header As Double
        Get
            Return m_Header.GetValueOrDefault()
        End Get
        Set(ByVal value As Double)
            m_Header = value
        End Set
    End Property

    Public Property _Footer As Double
        Get
            Return m_Footer.GetValueOrDefault()
        End Get
        Set(ByVal value As Double)
            m_Footer = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only SQL text for the top margin. The other _strXxx properties follow the same pattern
    ''' for their own fields.
    ''' </summary>
    Public ReadOnly Property _strTop As String
        Get
            Return SqlValue(m_Top)
        End Get
    End Property

    Public ReadOnly Property _strBottom As String
        Get
            Return SqlValue(m_Bottom)
        End Get
    End Property

    Public ReadOnly Property _strLeft As String
        Get
            Return SqlValue(m_Left)
        End Get
    End Property

    Public ReadOnly Property _strRight As String
        Get
            Return SqlValue(m_Right)
        End Get
    End Property

    Public ReadOnly Property _strHeader As String
        Get
            Return SqlValue(m_Header)
        End Get
    End Property

    Public ReadOnly Property _strFooter As String
        Get
            Return SqlValue(m_Footer)
        End Get
    End Property

    ''' <summary>SQL リテラル(未設定 = null)</summary>
    Private Shared Function SqlValue(ByVal value As Double?) As String
        ' An unset margin becomes the unquoted word null, so it can be placed directly into SQL.
        If Not value.HasValue Then Return "null"
        ' InvariantCulture fixes "." as the decimal point, e.g. 2.5 gives "2.5" even where the
        ' current culture would write "2,5".
        Return value.Value.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
End Class

Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("welsaVan.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property RKEYNAME() As String
            Get
                Return ResourceManager.GetString("RKEYNAME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REG_DBTYPE_LOCAL() As String
            Get
                Return ResourceManager.GetString("REG_DBTYPE_LOCAL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REG_DBTYPE_OPTIONAL() As String
            Get
                Return ResourceManager.GetString("REG_DBTYPE_OPTIONAL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REG_APPTYPE_STD() As String
            Get
                Return ResourceManager.GetString("REG_APPTYPE_STD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REG_APPTYPE_ADMIN() As String
            Get
                Return ResourceManager.GetString("REG_APPTYPE_ADMIN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REG_APPTYPE_CLIENT() As String
            Get
                Return ResourceManager.GetString("REG_APPTYPE_CLIENT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LICENSE_BASEDATE() As String
            Get
                Return ResourceManager.GetString("LICENSE_BASEDATE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property COMPANY_NAME() As String
            Get
                Return ResourceManager.GetString("COMPANY_NAME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PRODUCT_NAME() As String
            Get
                Return ResourceManager.GetString("PRODUCT_NAME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property COMPANY_URL() As String
            Get
                Return ResourceManager.GetString("COMPANY_URL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property APP_VERSION() As String
            Get
                Return ResourceManager.GetString("APP_VERSION", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property APP_TYPE_STD() As String
            Get
                Return ResourceManager.GetString("APP_TYPE_STD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property APP_TYPE_NT_ADMIN() As String
            Get
                Return ResourceManager.GetString("APP_TYPE_NT_ADMIN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property APP_TYPE_NT_CLIENT() As String
            Get
                Return ResourceManager.GetString("APP_TYPE_NT_CLIENT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property APP_TYPE_TRIAL() As String
            Get
                Return ResourceManager.GetString("APP_TYPE_TRIAL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REG_KEY_LICENSE_DATA() As String
            Get
                Return ResourceManager.GetString("REG_KEY_LICENSE_DATA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REG_KEY_DAMMY1_DATA() As String
            Get
                Return ResourceManager.GetString("REG_KEY_DAMMY1_DATA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REG_KEY_DAMMY2_DATA() As String
            Get
                Return ResourceManager.GetString("REG_KEY_DAMMY2_DATA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REG_KEY_DAMMY3_DATA() As String
            Get
                Return ResourceManager.GetString("REG_KEY_DAMMY3_DATA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REG_KEY_DAMMY4_DATA() As String
            Get
                Return ResourceManager.GetString("REG_KEY_DAMMY4_DATA", resourceCulture)
            End Get
        End Property
    End Module
End Namespace

Option Strict On
Option Explicit On


Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class Messages

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Velvetia.Core.Erroo.Messages", GetType(Messages).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property Close() As String
            Get
                Return ResourceManager.GetString("Close", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DateModified() As String
            Get
                Return ResourceManager.GetString("DateModified", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property [DateTime]() As String
            Get
                Return ResourceManager.GetString("DateTime", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DefaultErrorMessage() As String
            Get
                Return ResourceManager.GetString("DefaultErrorMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Details() As String
            Get
                Return ResourceManager.GetString("Details", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EmptyCollection() As String
            Get
                Return ResourceManager.GetString("EmptyCollection", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrooReferenceNotice() As String
            Get
                Return ResourceManager.GetString("ErrooReferenceNotice", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorInvalidEmail() As String
            Get
                Return ResourceManager.GetString("ErrorInvalidEmail", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorInvalidPath() As String
            Get
                Return ResourceManager.GetString("ErrorInvalidPath", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorReportingNotEnabled() As String
            Get
                Return ResourceManager.GetString("ErrorReportingNotEnabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorTerm() As String
            Get
                Return ResourceManager.GetString("ErrorTerm", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Free() As String
            Get
                Return ResourceManager.GetString("Free", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Hidden() As String
            Get
                Return ResourceManager.GetString("Hidden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InnerException() As String
            Get
                Return ResourceManager.GetString("InnerException", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Language() As String
            Get
                Return ResourceManager.GetString("Language", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Message() As String
            Get
                Return ResourceManager.GetString("Message", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Method() As String
            Get
                Return ResourceManager.GetString("Method", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name() As String
            Get
                Return ResourceManager.GetString("Name", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Path() As String
            Get
                Return ResourceManager.GetString("Path", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Source() As String
            Get
                Return ResourceManager.GetString("Source", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SystemInfo() As String
            Get
                Return ResourceManager.GetString("SystemInfo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TechInfo() As String
            Get
                Return ResourceManager.GetString("TechInfo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TipReportPaste() As String
            Get
                Return ResourceManager.GetString("TipReportPaste", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Title() As String
            Get
                Return ResourceManager.GetString("Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Total() As String
            Get
                Return ResourceManager.GetString("Total", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property [Type]() As String
            Get
                Return ResourceManager.GetString("Type", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Undefined() As String
            Get
                Return ResourceManager.GetString("Undefined", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UrlReferrer() As String
            Get
                Return ResourceManager.GetString("UrlReferrer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UserInfo() As String
            Get
                Return ResourceManager.GetString("UserInfo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Value() As String
            Get
                Return ResourceManager.GetString("Value", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Version() As String
            Get
                Return ResourceManager.GetString("Version", resourceCulture)
            End Get
        End Property
    End Class
End Namespace

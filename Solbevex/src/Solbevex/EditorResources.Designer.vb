Option Strict On
Option Explicit On

Namespace Solbevex

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Solbevex.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property InsertImageButtonText() As String
            Get
                Return ResourceManager.GetString("InsertImageButtonText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ImageFileFormats() As String
            Get
                Return ResourceManager.GetString("ImageFileFormats", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InsertImageCommand() As String
            Get
                Return ResourceManager.GetString("InsertImageCommand", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FilePrefixText() As String
            Get
                Return ResourceManager.GetString("FilePrefixText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileErrorHeader() As String
            Get
                Return ResourceManager.GetString("FileErrorHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TempFileExists() As String
            Get
                Return ResourceManager.GetString("TempFileExists", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorCopyingFile() As String
            Get
                Return ResourceManager.GetString("ErrorCopyingFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property KeyEventDescription() As String
            Get
                Return ResourceManager.GetString("KeyEventDescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Format() As String
            Get
                Return ResourceManager.GetString("Format", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BlockQuoteFormatted() As String
            Get
                Return ResourceManager.GetString("BlockQuoteFormatted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NormalFormatted() As String
            Get
                Return ResourceManager.GetString("NormalFormatted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FormatP() As String
            Get
                Return ResourceManager.GetString("FormatP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Header1Formatted() As String
            Get
                Return ResourceManager.GetString("Header1Formatted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FormatH1() As String
            Get
                Return ResourceManager.GetString("FormatH1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property header2Formatted() As String
            Get
                Return ResourceManager.GetString("header2Formatted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FormatH2() As String
            Get
                Return ResourceManager.GetString("FormatH2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property header3Formatted() As String
            Get
                Return ResourceManager.GetString("header3Formatted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FormatH3() As String
            Get
                Return ResourceManager.GetString("FormatH3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FormatPropogationError() As String
            Get
                Return ResourceManager.GetString("FormatPropogationError", resourceCulture)
            End Get
        End Property
    End Module
End Namespace

' Stands in for the DevExpress WinForms controls (DevExpress.Utils, DevExpress.Images): a small
' replacement written on System.Windows.Forms with only what VelriVan uses.

Imports System.ComponentModel

Namespace DevExpress.Utils

    ''' <summary>
    ''' Named settings are kept in each ValueStore's dictionary by property name, and a getter
    ''' returns the type's default (False, Color.Empty, Nothing) or the given default (MiddleLeft
    ''' for ImageAlign) until the setting is first set. Every set raises Changed, even when the
    ''' value is unchanged. AppearanceObject raises its own Changed when its Options change, and any
    ''' TextOptions change sets Options.UseTextOptions, which reaches the AppearanceObject's Changed
    ''' through the same path.
    ''' </summary>
    Public Enum DefaultBoolean
        [True]
        [False]
        [Default]
    End Enum

    Public Enum HorzAlignment
        [Default]
        Near
        Center
        Far
    End Enum

    Public Enum WordWrap
        [Default]
        Wrap
        NoWrap
    End Enum

    ''' <summary>Keeps named values and reports each change (used so controls repaint).</summary>
    Public MustInherit Class ValueStore
        Private ReadOnly _values As New Dictionary(Of String, Object)
        Friend Event Changed As EventHandler

        Protected Function GetValue(Of T)(name As String, Optional defaultValue As T = Nothing) As T
            Dim v As Object = Nothing
            Return If(_values.TryGetValue(name, v), CType(v, T), defaultValue)
        End Function

        Protected Overridable Sub SetValue(name As String, value As Object)
            _values(name) = value
            OnChanged()
        End Sub

        Protected Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class AppearanceOptions
        Inherits ValueStore

        Public Property UseFont As Boolean
            Get
                Return GetValue(Of Boolean)("UseFont")
            End Get
            Set(value As Boolean)
                SetValue("UseFont", value)
            End Set
        End Property

        Public Property UseForeColor As Boolean
            Get
                Return GetValue(Of Boolean)("UseForeColor")
            End Get
            Set(value As Boolean)
                SetValue("UseForeColor", value)
            End Set
        End Property

        Public Property UseBackColor As Boolean
            Get
                Return GetValue(Of Boolean)("UseBackColor")
            End Get
            Set(value As Boolean)
                SetValue("UseBackColor", value)
            End Set
        End Property

        Public Property UseBorderColor As Boolean
            Get
                Return GetValue(Of Boolean)("UseBorderColor")
            End Get
            Set(value As Boolean)
                SetValue("UseBorderColor", value)
            End Set
        End Property

        Public Property UseImage As Boolean
            Get
                Return GetValue(Of Boolean)("UseImage")
            End Get
            Set(value As Boolean)
                SetValue("UseImage", value)
            End Set
        End Property

        Public Property UseImageAlign As Boolean
            Get
                Return GetValue(Of Boolean)("UseImageAlign")
            End Get
            Set(value As Boolean)
                SetValue("UseImageAlign", value)
            End Set
        End Property

        Public Property UseTextOptions As Boolean
            Get
                Return GetValue(Of Boolean)("UseTextOptions")
            End Get
            Set(value As Boolean)
                SetValue("UseTextOptions", value)
            End Set
        End Property

        Friend Sub Use(name As String)
            SetValue("Use" & name, True)
        End Sub
    End Class

    Public Class TextOptions
        Inherits ValueStore

        Public Property HAlignment As HorzAlignment
            Get
                Return GetValue(Of HorzAlignment)("HAlignment")
            End Get
            Set(value As HorzAlignment)
                SetValue("HAlignment", value)
            End Set
        End Property

        Public Property WordWrap As WordWrap
            Get
                Return GetValue(Of WordWrap)("WordWrap")
            End Get
            Set(value As WordWrap)
                SetValue("WordWrap", value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Look settings. As with the real controls, assigning a setting also turns its
    ''' Options.UseX on; a setting applies only while its UseX is True.
    ''' </summary>
    Public Class AppearanceObject
        Inherits ValueStore

        Public ReadOnly Property Options As New AppearanceOptions
        Public ReadOnly Property TextOptions As New TextOptions

        Public Sub New()
            AddHandler Options.Changed, Sub() OnChanged()
            AddHandler TextOptions.Changed, Sub() Options.UseTextOptions = True
        End Sub

        Protected Overrides Sub SetValue(name As String, value As Object)
            MyBase.SetValue(name, value)
            Options.Use(name)
        End Sub

        Public Property Font As Font
            Get
                Return GetValue(Of Font)("Font")
            End Get
            Set(value As Font)
                SetValue("Font", value)
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return GetValue(Of Color)("ForeColor")
            End Get
            Set(value As Color)
                SetValue("ForeColor", value)
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return GetValue(Of Color)("BackColor")
            End Get
            Set(value As Color)
                SetValue("BackColor", value)
            End Set
        End Property

        Public Property BorderColor As Color
            Get
                Return GetValue(Of Color)("BorderColor")
            End Get
            Set(value As Color)
                SetValue("BorderColor", value)
            End Set
        End Property

        Public Property Image As Image
            Get
                Return GetValue(Of Image)("Image")
            End Get
            Set(value As Image)
                SetValue("Image", value)
            End Set
        End Property

        Public Property ImageAlign As ContentAlignment
            Get
                Return GetValue("ImageAlign", ContentAlignment.MiddleLeft)
            End Get
            Set(value As ContentAlignment)
                SetValue("ImageAlign", value)
            End Set
        End Property
    End Class

    Public Class SerializableAppearanceObject
        Inherits AppearanceObject
    End Class

    Public Class KeyShortcut
        Public ReadOnly Property Key As Keys

        Public Sub New(key As Keys)
            Me.Key = key
        End Sub
    End Class

End Namespace

Namespace DevExpress.Images

    ''' <summary>The product art is not shipped: every image is a blank 16×16 placeholder.</summary>
    Public Class ImageResourceCache
        Public Shared ReadOnly Property [Default] As New ImageResourceCache

        ''' <summary>Returns a new, transparent 16×16 32-bit bitmap at each call (callers draw on it).</summary>
        Public Function GetImage(path As String) As Image
            Return New Bitmap(16, 16, Imaging.PixelFormat.Format32bppArgb)
        End Function
    End Class

End Namespace

' Stands in for the DevExpress WinForms controls (DevExpress.XtraEditors.Controls and
' .Repository): a small replacement written on System.Windows.Forms with only what VelriVan uses.

Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraEditors.Controls

    Public Enum ButtonPredefines
        Ellipsis
        Glyph
    End Enum

    Public Enum TextEditStyles
        Standard
        DisableTextEditor
        HideTextEditor
    End Enum

    Public Enum BorderStyles
        [Default]
        NoBorder
        Simple
    End Enum

    Public Enum StyleIndeterminate
        Inactive
        Checked
        Unchecked
    End Enum

    Public Enum PictureSizeMode
        Clip
        Squeeze
    End Enum

    Public Enum CameraMenuItemVisibility
        Auto
        Always
        Never
    End Enum

    ''' <summary>A button of a button editor. An Ellipsis button shows "…", a Glyph button its Caption.</summary>
    Public Class EditorButton
        Public Property Kind As ButtonPredefines
        Public Property Caption As String
        Public Property Width As Integer = -1
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public Property IsLeft As Boolean
        Public Property ImageLocation As ImageLocation
        Public Property Image As Image
        Public Property Shortcut As KeyShortcut
        Public Property Appearance As AppearanceObject
        Public Property ToolTip As String
        Public Property Tag As Object

        Public Sub New()
        End Sub

        Public Sub New(kind As ButtonPredefines, caption As String, width As Integer, enabled As Boolean, visible As Boolean, isLeft As Boolean,
                       imageLocation As ImageLocation, image As Image, shortcut As KeyShortcut, appearance As AppearanceObject,
                       toolTip As String, tag As Object, superTip As Object, enableImageTransparency As Boolean)
            Me.Kind = kind : Me.Caption = caption : Me.Width = width : Me.Enabled = enabled : Me.Visible = visible : Me.IsLeft = isLeft
            Me.ImageLocation = imageLocation : Me.Image = image : Me.Shortcut = shortcut : Me.Appearance = appearance
            Me.ToolTip = toolTip : Me.Tag = tag
        End Sub

        ''' <summary>The text the button shows.</summary>
        Friend ReadOnly Property DisplayText As String
            Get
                Return If(Kind = ButtonPredefines.Ellipsis, "...", Caption)
            End Get
        End Property
    End Class

    Public Class ButtonPressedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Button As EditorButton

        Public Sub New(button As EditorButton)
            Me.Button = button
        End Sub
    End Class

    Public Delegate Sub ButtonPressedEventHandler(sender As Object, e As ButtonPressedEventArgs)

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>Editor settings; in a grid the kind of item decides how a cell is shown.</summary>
    Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize

        Public Property Name As String
        Public Property AutoHeight As Boolean = True

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem
    End Class

    ''' <summary>A grid cell with it shows the cell's Image.</summary>
    Public Class RepositoryItemPictureEdit
        Inherits RepositoryItem

        Public Property AllowFocused As Boolean = True
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Property BorderStyle As Controls.BorderStyles
        Public Property [ReadOnly] As Boolean
        Public Property ShowMenu As Boolean = True
        Public Property ShowCameraMenuItem As Controls.CameraMenuItemVisibility
        Public Property SizeMode As Controls.PictureSizeMode
        Public Property ZoomAccelerationFactor As Double = 1.0
    End Class

    ''' <summary>A grid cell with it shows a check box; a click toggles it when the cell is editable.</summary>
    Public Class RepositoryItemCheckEdit
        Inherits RepositoryItem

        Public Property NullStyle As Controls.StyleIndeterminate
    End Class

    ''' <summary>A grid cell with it shows its first button (or nothing, disabled, when it has none).</summary>
    Public Class RepositoryItemButtonEdit
        Inherits RepositoryItemTextEdit

        Public ReadOnly Property Buttons As New List(Of Controls.EditorButton)
        Public Property TextEditStyle As Controls.TextEditStyles
        Public Event ButtonClick As Controls.ButtonPressedEventHandler

        Friend Sub RaiseButtonClick(sender As Object, e As Controls.ButtonPressedEventArgs)
            RaiseEvent ButtonClick(sender, e)
        End Sub
    End Class

End Namespace

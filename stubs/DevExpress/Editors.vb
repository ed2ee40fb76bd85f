' Stands in for the DevExpress WinForms controls (DevExpress.XtraEditors): a small replacement
' written on System.Windows.Forms with only what VelriVan uses.

Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    Public Enum ImageLocation
        [Default]
        TopRight
        MiddleLeft
        MiddleCenter
    End Enum

    Public Enum LabelAutoSizeMode
        [Default]
        None
        Horizontal
        Vertical
    End Enum

    Public Enum SplitFixedPanel
        None
        Panel1
        Panel2
    End Enum

    Public Enum SplitPanelVisibility
        Both
        Panel1
        Panel2
    End Enum

    Friend Module Placement
        ''' <summary>Where a box of the given size goes inside bounds for an alignment.</summary>
        Friend Function Place(size As Size, bounds As Rectangle, align As ContentAlignment) As Rectangle
            Dim a = CInt(align)
            Dim x = If((a And &H444) <> 0, bounds.Width - size.Width, If((a And &H222) <> 0, (bounds.Width - size.Width) \ 2, 0))
            Dim y = If((a And &H700) <> 0, bounds.Height - size.Height, If((a And &H70) <> 0, (bounds.Height - size.Height) \ 2, 0))
            Return New Rectangle(bounds.X + x, bounds.Y + y, size.Width, size.Height)
        End Function

        ''' <summary>The size shrunk, keeping its proportions, until it fits (never enlarged).</summary>
        Friend Function Squeeze(size As Size, room As Size) As Size
            Dim k = Math.Min(1.0, Math.Min(room.Width / Math.Max(1, size.Width), room.Height / Math.Max(1, size.Height)))
            Return New Size(CInt(size.Width * k), CInt(size.Height * k))
        End Function
    End Module

    ''' <summary>A Button whose Image is placed at ImageLocation (Default: left of the text).</summary>
    Public Class SimpleButton
        Inherits Button

        Private _imageLocation As ImageLocation

        Public Sub New()
            ImageLocation = ImageLocation.Default
        End Sub

        Public Property ImageLocation As ImageLocation
            Get
                Return _imageLocation
            End Get
            Set(value As ImageLocation)
                _imageLocation = value
                If value = ImageLocation.Default Then
                    ImageAlign = ContentAlignment.MiddleLeft
                    TextImageRelation = TextImageRelation.ImageBeforeText
                Else
                    ImageAlign = [Enum].Parse(GetType(ContentAlignment), value.ToString())
                    TextImageRelation = TextImageRelation.Overlay
                End If
            End Set
        End Property
    End Class

    ''' <summary>A Panel with a border unless BorderStyle is NoBorder.</summary>
    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize

        Private _borderStyle As BorderStyles

        Public Sub New()
            MyBase.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        End Sub

        Public Shadows Property BorderStyle As BorderStyles
            Get
                Return _borderStyle
            End Get
            Set(value As BorderStyles)
                _borderStyle = value
                MyBase.BorderStyle = If(value = BorderStyles.NoBorder, Windows.Forms.BorderStyle.None, Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>
    ''' A label drawn with its Appearance (Font, ForeColor, Image at ImageAlign, TextOptions), each
    ''' only while its Appearance.Options.UseX is True. With AllowHtmlString, &lt;b&gt;…&lt;/b&gt; is bold.
    ''' AutoSizeMode Default/Horizontal fits the size to the text, Vertical wraps the text in the
    ''' width and fits the height, None keeps the size (and wraps).
    ''' </summary>
    Public Class LabelControl
        Inherits Control

        Private Shared ReadOnly Measurer As Graphics = Graphics.FromImage(New Bitmap(1, 1))
        Private Shared ReadOnly Format As StringFormat = MakeFormat()
        Private _autoSizeMode As LabelAutoSizeMode
        Private _allowHtmlString As Boolean
        Private _sizing As Boolean

        Public ReadOnly Property Appearance As New AppearanceObject

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            SetStyle(ControlStyles.Selectable, False)
            AddHandler Appearance.Changed, Sub() UpdateLayout()
        End Sub

        Private Shared Function MakeFormat() As StringFormat
            Dim f = CType(StringFormat.GenericTypographic.Clone(), StringFormat)
            f.FormatFlags = f.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap
            Return f
        End Function

        Public Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return _autoSizeMode
            End Get
            Set(value As LabelAutoSizeMode)
                _autoSizeMode = value
                UpdateLayout()
            End Set
        End Property

        Public Property AllowHtmlString As Boolean
            Get
                Return _allowHtmlString
            End Get
            Set(value As Boolean)
                _allowHtmlString = value
                UpdateLayout()
            End Set
        End Property

        Private ReadOnly Property TextFont As Font
            Get
                Return If(Appearance.Options.UseFont AndAlso Appearance.Font IsNot Nothing, Appearance.Font, Font)
            End Get
        End Property

        Private ReadOnly Property Wraps As Boolean
            Get
                If Appearance.Options.UseTextOptions AndAlso Appearance.TextOptions.WordWrap <> WordWrap.Default Then
                    Return Appearance.TextOptions.WordWrap = WordWrap.Wrap
                End If
                Return _autoSizeMode = LabelAutoSizeMode.Vertical OrElse _autoSizeMode = LabelAutoSizeMode.None
            End Get
        End Property

        Private Structure Piece
            Public Text As String
            Public Bold As Boolean
            Public Width As Single
        End Structure

        ''' <summary>Splits the text into lines of pieces (words and blanks, bold or not) within maxWidth.</summary>
        Private Function LayoutText(regular As Font, bold As Font, maxWidth As Single) As List(Of List(Of Piece))
            Dim lines As New List(Of List(Of Piece)) From {New List(Of Piece)}
            Dim x As Single = 0
            Dim isBold = False
            Dim text = If(Me.Text, "").Replace(vbCrLf, vbLf)
            ' Only <b> and </b> are recognised here, so other tags such as <i> or <u> are laid out
            ' as literal text, unlike DevExpress, whose AllowHtmlString formats those tags too.
            Dim parts = If(_allowHtmlString, Regex.Split(text, "(</?b>)", RegexOptions.IgnoreCase), {text})
            For Each part In parts
                If _allowHtmlString AndAlso Regex.IsMatch(part, "^</?b>$", RegexOptions.IgnoreCase) Then
                    isBold = Not part.StartsWith("</")
                    Continue For
                End If
                For Each m As Match In Regex.Matches(part, "\n|[^\S\n]+|\S+")
                    If m.Value = vbLf Then
                        lines.Add(New List(Of Piece))
                        x = 0
                        Continue For
                    End If
                    Dim blank = m.Value.Trim().Length = 0
                    Dim w = Measurer.MeasureString(m.Value, If(isBold, bold, regular), PointF.Empty, Format).Width
                    If Wraps AndAlso Not blank AndAlso x > 0 AndAlso x + w > maxWidth Then
                        lines.Add(New List(Of Piece))
                        x = 0
                    End If
                    If blank AndAlso x = 0 AndAlso lines.Count > 1 Then Continue For
                    lines(lines.Count - 1).Add(New Piece With {.Text = m.Value, .Bold = isBold, .Width = w})
                    x += w
                Next
            Next
            Return lines
        End Function

        ''' <summary>A line's width without its trailing blanks.</summary>
        Private Shared Function LineWidth(line As List(Of Piece)) As Single
            Dim last = line.FindLastIndex(Function(p) p.Text.Trim().Length > 0)
            Return line.Take(last + 1).Sum(Function(p) p.Width)
        End Function

        Private Sub UpdateLayout()
            Invalidate()
            If _autoSizeMode = LabelAutoSizeMode.None OrElse _sizing Then Return
            _sizing = True
            Try
                Using bold As New Font(TextFont, FontStyle.Bold)
                    Dim vertical = _autoSizeMode = LabelAutoSizeMode.Vertical
                    Dim lines = LayoutText(TextFont, bold, If(vertical, ClientSize.Width, Single.MaxValue))
                    Dim height = lines.Count * TextFont.Height
                    If vertical Then
                        Me.Height = height
                    Else
                        Size = New Size(CInt(Math.Ceiling(lines.Max(Function(l) LineWidth(l)))) + 1, height)
                    End If
                End Using
            Finally
                _sizing = False
            End Try
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            UpdateLayout()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            UpdateLayout()
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            If _autoSizeMode = LabelAutoSizeMode.Vertical Then UpdateLayout()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Appearance.Options.UseImage AndAlso Appearance.Image IsNot Nothing Then
                Dim align = If(Appearance.Options.UseImageAlign, Appearance.ImageAlign, ContentAlignment.MiddleLeft)
                e.Graphics.DrawImage(Appearance.Image, Place(Appearance.Image.Size, ClientRectangle, align))
            End If
            Dim h = If(Appearance.Options.UseTextOptions, Appearance.TextOptions.HAlignment, HorzAlignment.Default)
            Dim f = TextFont
            Using bold As New Font(f, FontStyle.Bold), brush As New SolidBrush(If(Appearance.Options.UseForeColor, Appearance.ForeColor, ForeColor))
                Dim y = 0
                For Each line In LayoutText(f, bold, ClientSize.Width)
                    Dim room = ClientSize.Width - LineWidth(line)
                    Dim x = If(h = HorzAlignment.Center, room / 2, If(h = HorzAlignment.Far, room, 0))
                    For Each p In line
                        e.Graphics.DrawString(p.Text, If(p.Bold, bold, f), brush, CSng(x), y, Format)
                        x += p.Width
                    Next
                    y += f.Height
                Next
            End Using
        End Sub
    End Class

    ''' <summary>Shows its EditValue image, centred (SizeMode Squeeze shrinks it to fit).</summary>
    Public Class PictureEdit
        Inherits Control

        Private _editValue As Object

        Public ReadOnly Property Properties As New RepositoryItemPictureEdit

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property EditValue As Object
            Get
                Return _editValue
            End Get
            Set(value As Object)
                _editValue = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim img = TryCast(_editValue, Image)
            If img IsNot Nothing Then
                ' Any SizeMode other than Squeeze draws the image at its own size, centred and
                ' clipped, unlike DevExpress, whose Stretch and Zoom modes scale the image to the
                ' control.
                Dim size = If(Properties.SizeMode = PictureSizeMode.Squeeze, Squeeze(img.Size, ClientSize), img.Size)
                e.Graphics.DrawImage(img, Place(size, ClientRectangle, ContentAlignment.MiddleCenter))
            End If
            If Properties.BorderStyle <> BorderStyles.NoBorder Then
                ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            End If
        End Sub
    End Class

    ''' <summary>A progress bar showing EditValue (0–100).</summary>
    Public Class ProgressBarControl
        Inherits ProgressBar

        Private _editValue As Object = 0

        Public ReadOnly Property Properties As New RepositoryItem

        Public Property EditValue As Object
            Get
                Return _editValue
            End Get
            Set(value As Object)
                _editValue = value
                Me.Value = Math.Max(Minimum, Math.Min(Maximum, CInt(If(value, 0))))
            End Set
        End Property
    End Class

    ''' <summary>A marquee bar: a block sliding across while shown (drawn here: Mono's ProgressBar draws no marquee).</summary>
    Public Class MarqueeProgressBarControl
        Inherits Control

        Private ReadOnly _timer As New Timer With {.Interval = 30}
        Private _offset As Integer

        Public ReadOnly Property Properties As New RepositoryItem
        Public Property EditValue As Object

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            AddHandler _timer.Tick, Sub()
                                        _offset = (_offset + 4) Mod Math.Max(1, Width + Width \ 4)
                                        Invalidate()
                                    End Sub
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            _timer.Enabled = Visible
        End Sub

        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            _timer.Enabled = Visible AndAlso IsHandleCreated
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim inner = Rectangle.Inflate(ClientRectangle, -2, -2)
            e.Graphics.SetClip(inner)
            e.Graphics.FillRectangle(SystemBrushes.Highlight, inner.X + _offset - Width \ 4, inner.Y, Width \ 4, inner.Height)
            e.Graphics.ResetClip()
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
        End Sub
    End Class

    Public Class SplitGroupPanel
        Inherits Panel
    End Class

    ''' <summary>
    ''' Two panels side by side (Horizontal) or stacked, with a 5-pixel gap. SplitterPosition is the
    ''' size of FixedPanel (of Panel1 when none is fixed); PanelVisibility shows one panel or both.
    ''' </summary>
    Public Class SplitContainerControl
        Inherits Control
        Implements ISupportInitialize

        Private Const Gap As Integer = 5
        Private _horizontal As Boolean = True
        Private _fixedPanel As SplitFixedPanel = SplitFixedPanel.Panel1
        Private _splitterPosition As Integer = 100
        Private _panelVisibility As SplitPanelVisibility

        Public ReadOnly Property Panel1 As New SplitGroupPanel
        Public ReadOnly Property Panel2 As New SplitGroupPanel
        Public Property IsSplitterFixed As Boolean

        Public Sub New()
            Controls.Add(Panel1)
            Controls.Add(Panel2)
        End Sub

        Public Property Horizontal As Boolean
            Get
                Return _horizontal
            End Get
            Set(value As Boolean)
                _horizontal = value
                PerformLayout()
            End Set
        End Property

        Public Property FixedPanel As SplitFixedPanel
            Get
                Return _fixedPanel
            End Get
            Set(value As SplitFixedPanel)
                _fixedPanel = value
                PerformLayout()
            End Set
        End Property

        Public Property SplitterPosition As Integer
            Get
                Return _splitterPosition
            End Get
            Set(value As Integer)
                _splitterPosition = value
                PerformLayout()
            End Set
        End Property

        Public Property PanelVisibility As SplitPanelVisibility
            Get
                Return _panelVisibility
            End Get
            Set(value As SplitPanelVisibility)
                _panelVisibility = value
                PerformLayout()
            End Set
        End Property

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim r = ClientRectangle
            Panel1.Visible = _panelVisibility <> SplitPanelVisibility.Panel2
            Panel2.Visible = _panelVisibility <> SplitPanelVisibility.Panel1
            If _panelVisibility <> SplitPanelVisibility.Both Then
                Panel1.Bounds = r
                Panel2.Bounds = r
                Return
            End If
            Dim total = If(_horizontal, r.Width, r.Height)
            Dim first = Math.Max(0, Math.Min(total - Gap, If(_fixedPanel = SplitFixedPanel.Panel2, total - Gap - _splitterPosition, _splitterPosition)))
            If _horizontal Then
                Panel1.Bounds = New Rectangle(0, 0, first, r.Height)
                Panel2.Bounds = New Rectangle(first + Gap, 0, total - first - Gap, r.Height)
            Else
                Panel1.Bounds = New Rectangle(0, 0, r.Width, first)
                Panel2.Bounds = New Rectangle(0, first + Gap, r.Width, total - first - Gap)
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>
    ''' A text box with the buttons of Properties.Buttons. Typing or assigning EditValue raises
    ''' EditValueChanged; a button raises ButtonClick.
    ''' </summary>
    Public Class ButtonEdit
        Inherits Control

        Private ReadOnly _box As New TextBox With {.Dock = DockStyle.Fill}
        Private _editValue As Object

        Public ReadOnly Property Properties As New RepositoryItemButtonEdit
        Public Event EditValueChanged As EventHandler
        Public Event ButtonClick As ButtonPressedEventHandler

        Public Sub New()
            Controls.Add(_box)
            AddHandler _box.TextChanged, Sub() If Convert.ToString(_editValue) <> _box.Text Then EditValue = _box.Text
        End Sub

        Public Property EditValue As Object
            Get
                Return _editValue
            End Get
            Set(value As Object)
                If Equals(value, _editValue) Then Return
                _editValue = value
                _box.Text = Convert.ToString(value)
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            ' The buttons are built once, when the control is created, so later changes to
            ' Properties.Buttons are not shown, unlike DevExpress, where the editor follows its
            ' Buttons collection.
            For Each b In Properties.Buttons.Where(Function(x) x.Visible)
                Dim editorButton = b
                Dim button As New CaptionButton With {.Caption = b.DisplayText, .Enabled = b.Enabled,
                    .Dock = If(b.IsLeft, DockStyle.Left, DockStyle.Right),
                    .Width = If(b.Width > 0, b.Width, TextRenderer.MeasureText(b.DisplayText, Font).Width + 12)}
                AddHandler button.Click, Sub() RaiseEvent ButtonClick(Me, New ButtonPressedEventArgs(editorButton))
                Controls.Add(button)
            Next
            _box.BringToFront()
        End Sub

        ''' <summary>Draws its caption centred itself: Mono's Button shows no text when it is only 20 pixels high.</summary>
        Private Class CaptionButton
            Inherits Button

            Public Property Caption As String

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                MyBase.OnPaint(e)
                TextRenderer.DrawText(e.Graphics, Caption, Font, ClientRectangle, If(Enabled, ForeColor, SystemColors.GrayText),
                                      TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPrefix)
            End Sub
        End Class
    End Class

End Namespace

' Stand-in for DevComponents DotNetBar (commercial WinForms controls, served by no registry).
' The members the designers and code of 002 use, on plain WinForms controls: PanelEx is a Panel,
' ButtonX a Button that opens its SubItems as a menu, ButtonItem a menu entry, ExpandableSplitter
' a bar that hides and shows its ExpandableControl. The colour-scheme settings are kept, not drawn.
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    Public Enum eDotNetBarStyle
        OfficeXP
        Office2003
        VS2005
        Office2007
    End Enum

    Public Enum eSplitterStyle
        Office2003
        Office2007
    End Enum

    Public Enum eBorderType
        None
        SingleLine
    End Enum

    Public Enum eColorSchemePart
        None
        PanelBackground
        PanelBackground2
        PanelBorder
        PanelText
        ItemText
        BarBackground
        ItemPressedBackground
        ItemPressedBackground2
    End Enum

    Public Class ItemStyleColor
        Public Property ColorSchemePart As eColorSchemePart
    End Class

    Public Class ItemStyle
        Public Property Alignment As StringAlignment
        Public Property Border As eBorderType
        Public Property GradientAngle As Integer
        Public ReadOnly Property BackColor1 As New ItemStyleColor
        Public ReadOnly Property BackColor2 As New ItemStyleColor
        Public ReadOnly Property BorderColor As New ItemStyleColor
        Public ReadOnly Property ForeColor As New ItemStyleColor
    End Class

    Public Class ColorScheme
        Public Property DockSiteBackColorGradientAngle As Integer
    End Class

    Public Class PanelEx
        Inherits Panel
        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public ReadOnly Property Style As New ItemStyle
    End Class

    Public Class BaseItem
        Inherits Component
        Public Property Name As String
        Public Property Text As String
        Public Property Enabled As Boolean = True
        Public Property GlobalItem As Boolean
        Public Property Image As Image
        Public Property PopupWidth As Integer
        Public Event Click As EventHandler

        ''' <summary>Raises Click, as choosing the entry does.</summary>
        Public Sub RaiseClick()
            If Enabled Then RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class ButtonItem
        Inherits BaseItem
    End Class

    ''' <summary>A button; with sub-items, a click opens them as a menu.</summary>
    Public Class ButtonX
        Inherits Button
        ''' <summary>
        ''' Only stored: the click below opens the sub-items whenever there are any, whereas
        ''' DotNetBar's ButtonX with AutoExpandOnClick off opens them only from its split arrow.
        ''' </summary>
        Public Property AutoExpandOnClick As Boolean
        Public ReadOnly Property ColorScheme As New ColorScheme
        Public ReadOnly Property SubItems As New List(Of BaseItem)

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            If SubItems.Count = 0 Then Return
            Dim menu As New ContextMenuStrip()
            For Each item As BaseItem In SubItems
                Dim voce As New ToolStripMenuItem(item.Text, item.Image)
                voce.Name = item.Name
                voce.Enabled = item.Enabled
                Dim scelta As BaseItem = item
                AddHandler voce.Click, Sub() scelta.RaiseClick()
                menu.Items.Add(voce)
            Next
            menu.Show(Me, New Point(0, Height))
        End Sub
    End Class

    Public Class ExpandedChangeEventArgs
        Inherits EventArgs
        Public Property NewExpandedValue As Boolean
        Public Property Cancel As Boolean
    End Class

    ''' <summary>A bar beside ExpandableControl: a click hides or shows that control.</summary>
    Public Class ExpandableSplitter
        Inherits Control
        Private _expanded As Boolean = True

        Public Property ExpandableControl As Control
        ''' <summary>
        ''' Only stored, like the colours: this bar cannot be dragged to resize, unlike DotNetBar's
        ''' ExpandableSplitter, a Splitter whose drag respects MinSize.
        ''' </summary>
        Public Property MinSize As Integer
        Public Property Style As eSplitterStyle
        Public Property BackColor2 As Color
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property BackColor2SchemePart As eColorSchemePart
        Public Property ExpandFillColor As Color
        Public Property ExpandFillColorSchemePart As eColorSchemePart
        Public Property ExpandLineColor As Color
        Public Property ExpandLineColorSchemePart As eColorSchemePart
        Public Property GripDarkColor As Color
        Public Property GripDarkColorSchemePart As eColorSchemePart
        Public Property GripLightColor As Color
        Public Property GripLightColorSchemePart As eColorSchemePart
        Public Property HotBackColor As Color
        Public Property HotBackColor2 As Color
        Public Property HotBackColorSchemePart As eColorSchemePart
        Public Property HotBackColor2SchemePart As eColorSchemePart
        Public Property HotExpandFillColor As Color
        Public Property HotExpandFillColorSchemePart As eColorSchemePart
        Public Property HotExpandLineColor As Color
        Public Property HotExpandLineColorSchemePart As eColorSchemePart
        Public Property HotGripDarkColor As Color
        Public Property HotGripDarkColorSchemePart As eColorSchemePart
        Public Property HotGripLightColor As Color
        Public Property HotGripLightColorSchemePart As eColorSchemePart

        Public Event ExpandedChanging As ExpandedChangeEventHandler
        Public Event ExpandedChanged As ExpandedChangeEventHandler

        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(ByVal value As Boolean)
                If value = _expanded Then Return
                Dim e As New ExpandedChangeEventArgs With {.NewExpandedValue = value}
                RaiseEvent ExpandedChanging(Me, e)
                If e.Cancel Then Return
                _expanded = value
                If ExpandableControl IsNot Nothing Then ExpandableControl.Visible = value
                RaiseEvent ExpandedChanged(Me, e)
            End Set
        End Property

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            Expanded = Not Expanded
        End Sub
    End Class

    Public Delegate Sub ExpandedChangeEventHandler(ByVal sender As Object, ByVal e As ExpandedChangeEventArgs)

End Namespace

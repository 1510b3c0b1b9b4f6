' Stand-in replacement for the commercial ComponentOne docking tabs (C1.Win.C1Command), which this
' build does not have. It is written anew on Windows Forms' TabControl and holds only the members
' the program calls. With CanCloseTabs each tab shows a small x that closes its page.
Namespace C1.Win.C1Command

    Public Enum TabSizeModeEnum
        Normal
        Fixed
    End Enum

    Public Enum TabStyleEnum
        [Default]
        Office2010
    End Enum

    Public Enum VisualStyle
        Custom
    End Enum

    Public Class C1DockingTabPage
        Inherits TabPage

        Public Property CaptionText As String = ""

        ''' <summary>
        ''' The colour of the tab's text (used when the tabs are drawn here, with CanCloseTabs).
        ''' </summary>
        Public Property TabForeColor As Color = SystemColors.ControlText
    End Class

    Public Class C1DockingTab
        Inherits TabControl
        Implements System.ComponentModel.ISupportInitialize

        Private Const jmCloseSize As Integer = 9

        Private propCanCloseTabs As Boolean

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        ''' <summary>
        ''' Lets the user close a page with the x drawn on its tab. The page is removed and disposed.
        ''' </summary>
        Public Property CanCloseTabs() As Boolean
            Get
                Return propCanCloseTabs
            End Get
            Set(ByVal value As Boolean)
                propCanCloseTabs = value
                If value Then
                    DrawMode = TabDrawMode.OwnerDrawFixed
                    Padding = New Point(jmCloseSize + 8, Padding.Y)
                Else
                    DrawMode = TabDrawMode.Normal
                End If
            End Set
        End Property

        Public Property TabSizeMode As TabSizeModeEnum
        Public Property TabStyle As TabStyleEnum
        Public Property TabsSpacing As Integer
        Public Property VisualStyle As VisualStyle
        Public Property VisualStyleBase As VisualStyle

        ''' <summary>
        ''' Where the x of a tab is drawn: at the right end of the tab, centred on its height.
        ''' </summary>
        Private Function CloseBox(ByVal prmIndex As Integer) As Rectangle
            Dim rctTab As Rectangle = GetTabRect(prmIndex)

            Return New Rectangle(rctTab.Right - jmCloseSize - 5, rctTab.Top + (rctTab.Height - jmCloseSize) \ 2, jmCloseSize, jmCloseSize)
        End Function

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            Dim tabPage As TabPage = TabPages(e.Index)
            Dim clrText As Color = SystemColors.ControlText
            Dim rctClose As Rectangle = CloseBox(e.Index)

            If TypeOf tabPage Is C1DockingTabPage Then clrText = CType(tabPage, C1DockingTabPage).TabForeColor
            TextRenderer.DrawText(e.Graphics, tabPage.Text, Font, New Rectangle(e.Bounds.Left + 4, e.Bounds.Top, e.Bounds.Width - jmCloseSize - 10, e.Bounds.Height), _
                                  clrText, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
            Using penClose As New Pen(clrText, 2)
                e.Graphics.DrawLine(penClose, rctClose.Left, rctClose.Top, rctClose.Right, rctClose.Bottom)
                e.Graphics.DrawLine(penClose, rctClose.Left, rctClose.Bottom, rctClose.Right, rctClose.Top)
            End Using
            MyBase.OnDrawItem(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If Not propCanCloseTabs OrElse e.Button <> MouseButtons.Left Then Exit Sub
            For intTab As Integer = 0 To TabPages.Count - 1
                If CloseBox(intTab).Contains(e.Location) Then
                    Dim tabPage As TabPage = TabPages(intTab)
                    Dim tabShown As TabPage = SelectedTab

                    TabPages.Remove(tabPage)
                    tabPage.Dispose()
                    ' The page that stays shown: the one that was, or the closed page's neighbour.
                    If tabShown Is tabPage Then tabShown = If(TabPages.Count = 0, Nothing, TabPages(Math.Min(intTab, TabPages.Count - 1)))
                    If tabShown IsNot Nothing Then
                        SelectedIndex = -1
                        SelectedTab = tabShown
                    End If
                    Exit For
                End If
            Next
        End Sub
    End Class

End Namespace

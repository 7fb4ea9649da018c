' Stand-in for DevComponents DotNetBar, which no registry serves: the members that the program
' calls, on plain Windows Forms.

Namespace DevComponents.AdvTree

    ''' <summary>
    ''' A tree-list of checkable rows, shown as a ListView in Details view: one column a cell.
    ''' </summary>
    Public Class AdvTree
        Inherits ListView

        Public Sub New()
            View = View.Details
            CheckBoxes = True
            FullRowSelect = True
        End Sub

        Public ReadOnly Property Nodes As ListViewItemCollection
            Get
                Return Items
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A row; its text is Cells(0).
    ''' </summary>
    Public Class Node
        Inherits ListViewItem

        Public Sub New(text As String)
            MyBase.New(text)
        End Sub

        Public ReadOnly Property Cells As ListViewSubItemCollection
            Get
                Return SubItems
            End Get
        End Property

        ' Kept, not drawn: the shell's icons are blank placeholders here, and every row shows
        ' its check box.
        Public Property Image As Image
        Public Property CheckBoxVisible As Boolean
    End Class

    Public Class Cell
        Inherits ListViewItem.ListViewSubItem

        Public Sub New(text As String)
            Me.Text = text
        End Sub
    End Class

End Namespace

Namespace DevComponents.DotNetBar

    ''' <summary>
    ''' The theming component: plain stand-in, the forms keep the system's look.
    ''' </summary>
    Public Class StyleManager
        Inherits System.ComponentModel.Component
    End Class

End Namespace

' Stand-in for the Janus WinForms controls (GridEX and EditControls), which no registry serves
' here: small working replacements on the framework's own Windows Forms controls, with only the
' members that the plug-in's forms use.

Imports System.ComponentModel

Namespace Janus.Windows.UI

    Public Enum VisualStyle
        Standard = 0
    End Enum

End Namespace

Namespace Janus.Windows.GridEX

    Public Enum EditType
        NoEdit
    End Enum

    Public Enum SortOrder
        Ascending
        Descending
    End Enum

    ''' <summary>A grid on DataGridView; its columns come from the bound DataTable through RetrieveStructure.</summary>
    Public Class GridEX
        Inherits DataGridView

        Public ReadOnly RootTable As GridEXTable
        ''' <summary>
        ''' Setting this has no effect in this stub. In GridEX it shows or hides the box above the
        ''' grid where the user drags columns to group by them.
        ''' </summary>
        Public GroupByBoxVisible As Boolean = True

        Public Sub New()
            RootTable = New GridEXTable(Me)
            AutoGenerateColumns = False
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            RowHeadersVisible = False
        End Sub

        ''' <summary>Makes a column for each column of the bound table: a tick box for Boolean ones.</summary>
        Public Sub RetrieveStructure()
            Columns.Clear()
            ' This stub accepts only a DataTable as DataSource; any other source throws on this
            ' cast. GridEX also binds to other sources, such as a DataView or a list.
            For Each DC As DataColumn In CType(DataSource, DataTable).Columns
                Dim Column As DataGridViewColumn = If(DC.DataType Is GetType(Boolean), New DataGridViewCheckBoxColumn, New DataGridViewTextBoxColumn)
                Column.Name = DC.ColumnName
                Column.HeaderText = DC.ColumnName
                Column.DataPropertyName = DC.ColumnName
                Columns.Add(Column)
            Next
        End Sub

        ''' <summary>The visible columns share out the grid's width by their Width.</summary>
        Public ColumnAutoResize As Boolean

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If Not ColumnAutoResize Then Return
            Dim Total As Single = 0
            For Each Column As DataGridViewColumn In Columns
                If Column.Visible Then Total += Column.FillWeight
            Next
            For Each Column As DataGridViewColumn In Columns
                If Column.Visible Then Column.Width = CInt((ClientSize.Width - 4) * Column.FillWeight / Total)
            Next
        End Sub

        ''' <summary>The rows whose selector box is ticked, one still being edited included.</summary>
        Public Function GetCheckedRows() As GridEXRow()
            Dim Checked As New List(Of GridEXRow)
            Dim Selector As DataGridViewColumn = RootTable.Selector
            For Each Row As DataGridViewRow In Rows
                If Selector IsNot Nothing AndAlso CBool(Row.Cells(Selector.Index).EditedFormattedValue) Then
                    Checked.Add(New GridEXRow(Row))
                End If
            Next
            Return Checked.ToArray
        End Function
    End Class

    Public Class GridEXTable
        Public ReadOnly Columns As GridEXColumnCollection
        Public ReadOnly Groups As GridEXGroupCollection
        Friend Selector As DataGridViewColumn

        Friend Sub New(ByVal Grid As GridEX)
            Columns = New GridEXColumnCollection(Me, Grid)
            Groups = New GridEXGroupCollection(Grid)
        End Sub
    End Class

    Public Class GridEXColumnCollection
        Private ReadOnly Table As GridEXTable
        Private ReadOnly Grid As GridEX

        Friend Sub New(ByVal Table As GridEXTable, ByVal Grid As GridEX)
            Me.Table = Table
            Me.Grid = Grid
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Integer) As GridEXColumn
            Get
                Return New GridEXColumn(Table, Grid.Columns(Index))
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Name As String) As GridEXColumn
            Get
                Return New GridEXColumn(Table, Grid.Columns(Name))
            End Get
        End Property
    End Class

    Public Class GridEXColumn
        Private ReadOnly Table As GridEXTable
        Friend ReadOnly Column As DataGridViewColumn

        Friend Sub New(ByVal Table As GridEXTable, ByVal Column As DataGridViewColumn)
            Me.Table = Table
            Me.Column = Column
        End Sub

        ''' <summary>The column's boxes tick the rows that GetCheckedRows returns.</summary>
        Public WriteOnly Property ActAsSelector As Boolean
            Set(ByVal Value As Boolean)
                Table.Selector = If(Value, Column, Nothing)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return Column.Visible
            End Get
            Set(ByVal Value As Boolean)
                Column.Visible = Value
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return Column.Width
            End Get
            Set(ByVal Value As Integer)
                Column.Width = Value
                Column.FillWeight = Value
                Column.DataGridView.PerformLayout()
            End Set
        End Property

        Public WriteOnly Property EditType As EditType
            Set(ByVal Value As EditType)
                Column.ReadOnly = (Value = Global.Janus.Windows.GridEX.EditType.NoEdit)
            End Set
        End Property
    End Class

    Public Class GridEXGroup
        Friend ReadOnly Column As GridEXColumn
        Friend ReadOnly SortOrder As SortOrder

        Public Sub New(ByVal Column As GridEXColumn, ByVal SortOrder As SortOrder)
            Me.Column = Column
            Me.SortOrder = SortOrder
        End Sub
    End Class

    ''' <summary>Shows the rows grouped by sorting them on the group's column.</summary>
    Public Class GridEXGroupCollection
        Private ReadOnly Grid As GridEX

        Friend Sub New(ByVal Grid As GridEX)
            Me.Grid = Grid
        End Sub

        Public Sub Add(ByVal Group As GridEXGroup)
            ' Each Add replaces the previous sort, so only the last group added decides the order,
            ' and no group header rows are drawn. GridEX nests its groups and shows a header row
            ' for each group value.
            Grid.Sort(Group.Column.Column, If(Group.SortOrder = SortOrder.Ascending, ListSortDirection.Ascending, ListSortDirection.Descending))
        End Sub
    End Class

    Public Class GridEXRow
        Private ReadOnly Row As DataGridViewRow

        Friend Sub New(ByVal Row As DataGridViewRow)
            Me.Row = Row
        End Sub

        Public ReadOnly Property Cells(ByVal Index As Integer) As GridEXCell
            Get
                Return New GridEXCell(Row.Cells(Index))
            End Get
        End Property
    End Class

    Public Class GridEXCell
        Private ReadOnly Cell As DataGridViewCell

        Friend Sub New(ByVal Cell As DataGridViewCell)
            Me.Cell = Cell
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return Convert.ToString(Cell.Value)
            End Get
        End Property

        Public ReadOnly Property Value As Object
            Get
                Return Cell.Value
            End Get
        End Property
    End Class

End Namespace

Namespace Janus.Windows.EditControls

    Public Enum ComboStyle
        Combo
        DropDownList
    End Enum

    Public Class UIButton
        Inherits Button
        Public ReadOnly StateStyles As New UIStateStyles(Me)
        ''' <summary>
        ''' This flag and VisualStyle are ignored here, and the button is always drawn as a plain
        ''' Windows Forms button. In the Janus controls, UseThemes chooses whether the system theme
        ''' draws the control.
        ''' </summary>
        Public UseThemes As Boolean = True
        Public VisualStyle As Janus.Windows.UI.VisualStyle

        Public Sub New()
            TextImageRelation = TextImageRelation.ImageBeforeText
        End Sub
    End Class

    Public Class UIStateStyles
        Public ReadOnly FormatStyle As UIFormatStyle

        Friend Sub New(ByVal Owner As Control)
            FormatStyle = New UIFormatStyle(Owner)
        End Sub
    End Class

    Public Class UIFormatStyle
        Private ReadOnly Owner As Control

        Friend Sub New(ByVal Owner As Control)
            Me.Owner = Owner
        End Sub

        Public Property ForeColor As Color
            Get
                Return Owner.ForeColor
            End Get
            Set(ByVal Value As Color)
                Owner.ForeColor = Value
            End Set
        End Property
    End Class

    Public Class UICheckBox
        Inherits CheckBox
        Public UseThemes As Boolean = True
        Public VisualStyle As Janus.Windows.UI.VisualStyle
    End Class

    Public Class UIProgressBar
        Inherits ProgressBar
        Public UseThemes As Boolean = True
        Public VisualStyle As Janus.Windows.UI.VisualStyle
    End Class

    ''' <summary>A combo box whose items carry a text and a value.</summary>
    Public Class UIComboBox
        Inherits ComboBox
        Public UseThemes As Boolean = True
        Public VisualStyle As Janus.Windows.UI.VisualStyle

        Public WriteOnly Property ComboStyle As ComboStyle
            Set(ByVal Value As ComboStyle)
                DropDownStyle = If(Value = Global.Janus.Windows.EditControls.ComboStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property

        Public Shadows ReadOnly Property Items As UIComboBoxItemCollection
            Get
                Return New UIComboBoxItemCollection(MyBase.Items)
            End Get
        End Property

        ''' <summary>The value of the chosen item, Nothing where none is chosen.</summary>
        Public Shadows ReadOnly Property SelectedValue As Object
            Get
                Dim Chosen As UIComboBoxItem = TryCast(SelectedItem, UIComboBoxItem)
                Return If(Chosen Is Nothing, Nothing, Chosen.Value)
            End Get
        End Property
    End Class

    Public Class UIComboBoxItemCollection
        Private ReadOnly Items As ComboBox.ObjectCollection

        Friend Sub New(ByVal Items As ComboBox.ObjectCollection)
            Me.Items = Items
        End Sub

        Public Function Add(ByVal Text As String, ByVal Value As Object) As Integer
            Return Items.Add(New UIComboBoxItem With {.Text = Text, .Value = Value})
        End Function
    End Class

    Public Class UIComboBoxItem
        Public Text As String
        Public Value As Object

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

End Namespace

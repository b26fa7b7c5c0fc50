Imports System.Reflection

Public Class FormTests
    ''' <summary>
    ''' Builds a bound grid of text columns Col1 to ColN with one row per array, and the
    ''' BindingContext lets the binding fill rows although the grid is on no form.
    ''' </summary>
    Private Shared Function Grid(ByVal Columns As Integer, ParamArray Rows As Object()()) As DataGridView
        Dim Tbl As New DataTable
        For c As Integer = 1 To Columns
            Tbl.Columns.Add("Col" & c)
        Next
        For Each Row As Object() In Rows
            Tbl.Rows.Add(Row)
        Next
        Return New DataGridView With {.AllowUserToAddRows = False, .BindingContext = New BindingContext, .DataSource = Tbl}
    End Function

    <Fact>
    Public Sub CheckErrorMarksEachEmptyTaggedField()
        Dim Frm As New Form, ErrP As New ErrorProvider
        Dim Name As New TextBox With {.Tag = "Name"}, City As New TextBox With {.Tag = "City"}
        Dim Filled As New TextBox With {.Tag = "Code", .Text = "7"}, Untagged As New TextBox
        Frm.Controls.AddRange({Name, City, Filled, Untagged})
        Assert.True(DBHandel.CheckError(ErrP, Frm))
        ' Only empty boxes with a Tag get an error, reading "Enter " plus the Tag, while the
        ' filled box and the untagged box get none.
        Assert.Equal({"Enter Name", "Enter City", "", ""}, {ErrP.GetError(Name), ErrP.GetError(City), ErrP.GetError(Filled), ErrP.GetError(Untagged)})
        Name.Text = "A" : City.Text = "B"
        Assert.False(DBHandel.CheckError(ErrP, Frm))
        ' Once the fields are filled, the call returns False and clears the earlier errors.
        Assert.Equal("", ErrP.GetError(Name))
    End Sub

    <Fact>
    Public Sub ClearFormEmptiesTextAndCombo()
        Dim Frm As New Form, Txt As New TextBox With {.Text = "x"}, Cmb As New ComboBox
        Cmb.Items.AddRange({"a", "b"})
        Cmb.SelectedIndex = 1
        Frm.Controls.AddRange({Txt, Cmb})
        DBHandel.ClearForm(Frm)
        Assert.Equal("", Txt.Text)
        Assert.Equal(-1, Cmb.SelectedIndex)
    End Sub

    <Fact>
    Public Sub GetColumnTotalAddsOneColumn()
        Dim G As DataGridView = Grid(2, {"a", "1.5"}, {"b", "12"})
        ' The extra new-row line adds nothing, so the total is 1.5 + 12 = 13.5.
        G.AllowUserToAddRows = True
        Assert.Equal(13.5, DBHandel.GetColumnTotal(G, 1))
    End Sub

    <Fact>
    Public Sub GetSelectedTotalShowsSumOfSelectedCells()
        Dim G As DataGridView = Grid(2, {"1", "2.5"}, {"4", "8"})
        G.AllowUserToAddRows = True
        G.ClearSelection()
        G.Rows(0).Cells(1).Selected = True
        G.Rows(1).Cells(0).Selected = True
        ' The selected cells hold 2.5 and 4 plus an empty new-row cell, and together they sum to
        ' 6.5.
        G.Rows(2).Cells(0).Selected = True
        Dim Said As String = Nothing
        ' GetSelectedTotal blocks in a message box, so a timer ticking inside its message loop
        ' finds that box by its private msgbox_text field, keeps the text and closes the box to
        ' let the call return.
        Dim T As New Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               For Each F As Form In Application.OpenForms
                                   Dim Text As FieldInfo = F.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                   If Text Is Nothing Then Continue For
                                   Said = Text.GetValue(F)
                                   T.Stop()
                                   F.Close()
                                   Exit For
                               Next
                           End Sub
        T.Start()
        DBHandel.GetSelectedTotal(G)
        Assert.Equal("Total is:6.5", Said)
    End Sub

    <Theory>
    <InlineData(1, "xlPortrait")>
    <InlineData(2, "xlLandscape")>
    Public Sub DGVToExcelPrintsTheSheet(ByVal PortLand As Integer, ByVal Orientation As String)
        ' Thirteen columns span A to M, which is why the title is merged over A1:M1.
        Dim Row1 = Enumerable.Range(1, 13).Select(Function(i) CObj(i)).ToArray()
        Dim G As DataGridView = Grid(13, Row1, Row1.Reverse().ToArray())
        Dim Out As New IO.StringWriter, Before As IO.TextWriter = Console.Out
        ' The Excel stub prints the sheet to standard output when made visible, so the output is
        ' captured here and Console.Out is restored afterwards even on failure.
        Console.SetOut(Out)
        Try
            DBHandel.DGVToExcel(G, "Stock", PortLand)
        Finally
            Console.SetOut(Before)
        End Try
        Dim Lines As String() = Out.ToString().Split({Environment.NewLine}, StringSplitOptions.None)
        Assert.Equal("Sheet: Report", Lines(0))
        ' The title row holds the caption in its first cell and twelve empty cells after it.
        Assert.Equal("Stock" & New String(vbTab, 12), Lines(1))
        Assert.Equal(String.Join(vbTab, Enumerable.Range(1, 13).Select(Function(i) "Col" & i)), Lines(2))
        Assert.Equal(String.Join(vbTab, Row1), Lines(3))
        Assert.Equal(String.Join(vbTab, Row1.Reverse()), Lines(4))
        Assert.Equal("Merged: A1:M1", Lines(5))
        ' PortLand values 1 and 2 match the xlPortrait and xlLandscape values.
        Assert.Equal("Orientation: " & Orientation, Lines(6))
    End Sub
End Class

' The jobs share the static DBHandel.Cnstr, so no two tests run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Supplies the SaveTable1 that SaveRecord calls for ProcNo 1, copying the two text boxes into the
''' row, and ItemNo goes in as text.
''' </summary>
Public Class ItemForm
    Inherits Form
    Public ReadOnly TxtNo As New TextBox, TxtName As New TextBox

    Public Sub SaveTable1(ByVal Rw As DataRow)
        Rw("ItemNo") = TxtNo.Text
        Rw("ItemName") = TxtName.Text
    End Sub
End Class

Public Class DatabaseTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts on its own temporary file
    ''' holding Pen as item 1 at 12.5 and Ink as item 4 at 30.
    ''' </summary>
    Public Sub New()
        DBHandel.Cnstr = "Driver=SQLite3;Database=" & IO.Path.GetTempFileName()
        DBHandel.ExecuteCmd(IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SeriesMast.sql")))
        DBHandel.ExecuteCmd("Create Table Item (ItemNo Integer Primary Key, ItemName Varchar(50), Amount Double)")
        DBHandel.ExecuteCmd("Insert Into Item Values (1, 'Pen', 12.5), (4, 'Ink', 30)")
    End Sub

    <Fact>
    Public Sub SaveRecordAddsRowsThenChangesOne()
        Dim Frm As New ItemForm
        Frm.TxtNo.Text = "7" : Frm.TxtName.Text = "Book"
        DBHandel.SaveRecord("Select * From Item", False, 1, Frm)
        Frm.TxtNo.Text = "8" : Frm.TxtName.Text = "Clip"
        DBHandel.SaveRecord("Select * From Item", False, 1, Frm)
        Frm.TxtName.Text = "Paper Clip"
        ' True changes the first row the query returns instead of adding one, and TxtNo still
        ' reads 8, so the key stays the same.
        DBHandel.SaveRecord("Select * From Item Where ItemNo=8", True, 1, Frm)
        Dim Tbl As DataTable = DBHandel.GridSet("Select ItemName From Item Where ItemNo > 4 Order By ItemNo")
        ' Only items 7 and 8 pass the filter, and item 8 shows the edited name, so the third save
        ' replaced a row rather than adding one.
        Assert.Equal({"Book", "Paper Clip"}, Tbl.Rows.Cast(Of DataRow).Select(Function(r) r(0)))
    End Sub

    <Fact>
    Public Sub ViewRecordGivesFirstRowOrNothing()
        Assert.Equal("Ink", DBHandel.ViewRecord("Select * From Item Order By ItemNo Desc")("ItemName"))
        ' No matching row gives Nothing here, while ViewSingleRecord below gives an empty string.
        Assert.Null(DBHandel.ViewRecord("Select * From Item Where ItemNo=9"))
    End Sub

    <Fact>
    Public Sub ViewSingleRecordGivesFirstValueOrEmpty()
        Assert.Equal("Pen", DBHandel.ViewSingleRecord("Select ItemName From Item Where ItemNo=1"))
        Assert.Equal("", DBHandel.ViewSingleRecord("Select ItemName From Item Where ItemNo=9"))
    End Sub

    <Fact>
    Public Sub NextNoIsHighestPlusOne()
        Assert.Equal(5, DBHandel.NextNo("Select Max(ItemNo) From Item"))
        ' Max over the empty SeriesMast table yields null, and NextNo still gives 1.
        Assert.Equal(1, DBHandel.NextNo("Select Max(SeriesNo) From SeriesMast"))
    End Sub

    <Fact>
    Public Sub SeriesNumbersAreStoredPerSeries()
        DBHandel.ExecuteCmd("Insert Into SeriesMast Values ('Bill', 0), ('Order', 40)")
        Assert.Equal(1, DBHandel.SeriesNextNo("Bill"))
        DBHandel.UpdateSeries("Bill", 1)
        Assert.Equal(2, DBHandel.SeriesNextNo("Bill"))
        ' Updating Bill leaves Order, stored as 40, at 41.
        Assert.Equal(41, DBHandel.SeriesNextNo("Order"))
    End Sub

    <Fact>
    Public Sub AddComboPutsDefaultFirst()
        Dim Cmb As New ComboBox
        Cmb.Items.Add("Old")
        DBHandel.AddCombo("Select ItemName, ItemNo From Item Order By ItemNo", Cmb, "All")
        ' The old item is gone, and only the first column of each row is listed.
        Assert.Equal({"All", "Pen", "Ink"}, Cmb.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub RowStatusTellsWhetherRowsExist()
        Assert.True(DBHandel.RowStatus("Select * From Item Where ItemNo=4"))
        Assert.False(DBHandel.RowStatus("Select * From Item Where ItemNo=9"))
    End Sub

    <Fact>
    Public Sub GridSetGivesRowsAndColumns()
        Dim Tbl As DataTable = DBHandel.GridSet("Select ItemNo, Amount From Item")
        Assert.Equal(2, Tbl.Columns.Count)
        Assert.Equal(42.5, Tbl.Compute("Sum(Amount)", ""))
    End Sub

    <Fact>
    Public Sub ExecuteCmdChangesData()
        DBHandel.ExecuteCmd("Update Item Set Amount=99 Where ItemNo=1")
        ' The stored Double 99 reads back as the text "99".
        Assert.Equal("99", DBHandel.ViewSingleRecord("Select Amount From Item Where ItemNo=1"))
    End Sub
End Class

' A short caller of the library: one customer form, built in code, on a SQLite file.
Module Program
    Sub Main(ByVal Args As String())
        Dim Here As String = AppDomain.CurrentDomain.BaseDirectory
        ' The database path comes from the first argument when one is given, else from Example.db
        ' beside the executable.
        Dim DbFile As String = If(Args.Length > 0, Args(0), IO.Path.Combine(Here, "Example.db"))
        ' This is tested before any command runs, so the schema and seed rows below go only into a
        ' database file that did not exist yet.
        Dim IsNew As Boolean = Not IO.File.Exists(DbFile)
        DBHandel.Cnstr = "Driver=SQLite3;Database=" & DbFile
        If IsNew Then
            DBHandel.ExecuteCmd(IO.File.ReadAllText(IO.Path.Combine(Here, "SeriesMast.sql")))
            ' The Customer series starts at 0, so the first SeriesNextNo call gives 1, just as a
            ' series stored as 40 gives 41.
            DBHandel.ExecuteCmd("Insert Into SeriesMast Values ('Customer', 0)")
            ' SaveTable1 fills these columns, and Amount, as the fourth column, is the index 3
            ' that ShowCustomers totals.
            DBHandel.ExecuteCmd("Create Table Customer (CustNo Integer Primary Key, CustName Varchar(50), City Varchar(50), Amount Double)")
        End If
        Application.Run(New CustomerForm)
    End Sub
End Module

Public Class CustomerForm
    Inherits Form
    ''' <summary>
    ''' CheckError flags every empty box that has a Tag with "Enter " plus the Tag, so all three
    ''' fields are required.
    ''' </summary>
    Private ReadOnly TxtName As New TextBox With {.Tag = "Name", .Location = New Point(110, 10)}
    Private ReadOnly TxtCity As New TextBox With {.Tag = "City", .Location = New Point(110, 40)}
    Private ReadOnly TxtAmount As New TextBox With {.Tag = "Amount", .Location = New Point(110, 70)}
    Private ReadOnly CmbCities As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(300, 10)}
    Private ReadOnly Grid As New DataGridView With {.AllowUserToAddRows = False, .ReadOnly = True, .Location = New Point(10, 110), .Size = New Size(560, 200)}
    Private ReadOnly LblTotal As New Label With {.Location = New Point(10, 320), .Size = New Size(560, 40)}
    Private ReadOnly Errors As New ErrorProvider
    Private CustNo As Integer

    Public Sub New()
        Text = "Customers"
        ClientSize = New Size(580, 370)
        Dim BtnSave As New Button With {.Text = "Save", .Location = New Point(300, 40)}
        Dim BtnExport As New Button With {.Text = "Export", .Location = New Point(300, 70)}
        AddHandler BtnSave.Click, AddressOf SaveClick
        AddHandler BtnExport.Click, Sub() DBHandel.DGVToExcel(Grid, "Customers")
        Controls.AddRange({New Label With {.Text = "Name", .Location = New Point(10, 13)}, TxtName,
                           New Label With {.Text = "City", .Location = New Point(10, 43)}, TxtCity,
                           New Label With {.Text = "Amount", .Location = New Point(10, 73)}, TxtAmount,
                           CmbCities, BtnSave, BtnExport, Grid, LblTotal})
        AddHandler Load, Sub() ShowCustomers()
    End Sub

    ' SaveRecord calls this with ProcNo 1 to fill the new row.
    Public Sub SaveTable1(ByVal Rw As DataRow)
        Rw("CustNo") = CustNo
        Rw("CustName") = TxtName.Text
        Rw("City") = TxtCity.Text
        Rw("Amount") = Val(TxtAmount.Text)
    End Sub

    Private Sub SaveClick(ByVal sender As Object, ByVal e As EventArgs)
        If DBHandel.CheckError(Errors, Me) Then Exit Sub
        ' The number is taken, used for the new row, and only then written back to the series, so
        ' a save that throws leaves the series unchanged.
        CustNo = DBHandel.SeriesNextNo("Customer")
        ' False adds a new row rather than changing the first row the query returns.
        DBHandel.SaveRecord("Select * From Customer", False, 1, Me)
        DBHandel.UpdateSeries("Customer", CustNo)
        DBHandel.ClearForm(Me)
        ShowCustomers()
    End Sub

    Private Sub ShowCustomers()
        DBHandel.AddCombo("Select Distinct City From Customer Order By City", CmbCities, "All Cities")
        Grid.DataSource = DBHandel.GridSet("Select * From Customer Order By CustNo")
        ' AmountInWords returns text with a leading space, so 2356789.75 shows as "Total: Rupees
        ' Twenty Three Lakh ... Paise Only".
        LblTotal.Text = "Total:" & DBHandel.AmountInWords(DBHandel.GetColumnTotal(Grid, 3), DBHandel.Country.Indian, True, True)
    End Sub
End Class

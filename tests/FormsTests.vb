' Each test starts the SQL Server stand-in on the program's script and port (src/App.config),
' drives a form as the program does, and reads back what was saved with a new PeopleTableAdapter.
Public Class FormsTests
    Implements IDisposable

    Private ReadOnly server As New SqlServer.Server(1433, "../../../../src/TECHNET.sql")

    Public Sub New()
        ' Mono's settings provider reads <entry assembly>.config, and the test host has none: hand
        ' the setting over from src/App.config, this project's config, where the .NET Framework reads it.
        DataManipSQLSrv.My.MySettings.Default("TECHNETConnectionString") = Configuration.ConfigurationManager.ConnectionStrings("DataManipSQLSrv.My.MySettings.TECHNETConnectionString").ConnectionString
        server.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Data.SqlClient.SqlConnection.ClearAllPools()
        server.Stop()
    End Sub

    Private Shared Function Saved() As TECHNETDataSet.PeopleDataTable
        Dim people As New TECHNETDataSet.PeopleDataTable
        Call New TECHNETDataSetTableAdapters.PeopleTableAdapter().Fill(people)
        Return people
    End Function

    Private Shared Function OpenLinqFrm() As LinqFrm
        Dim form As New LinqFrm
        form.Show()
        Return form
    End Function

    <Fact>
    Public Sub LinqFrmListsJohnRowsAndAllNames()
        Using form = OpenLinqFrm()
            Dim shown = form.DataGridView1.Rows.Cast(Of Windows.Forms.DataGridViewRow).Select(Function(r) r.Cells("Name").Value)
            Assert.Equal({"John Smith"}, shown)
            Assert.Equal(Saved().Select(Function(p) p.Name), form.ComboBox1.Items.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Public Sub EditedCityIsSavedWhenTheCellIsLeft()
        Using form = OpenLinqFrm()
            Dim grid = form.DataGridView1
            ' Mono marks a List-bound grid's columns read-only and raises CellValidated before it
            ' commits an edit: set the value first, as the .NET Framework commits before
            ' CellValidated, then leave the cell in edit mode.
            grid.Columns("City").ReadOnly = False
            grid.CurrentCell = grid.Rows(0).Cells("City")
            grid.CurrentCell.Value = "Rome"
            grid.BeginEdit(True)
            grid.CurrentCell = grid.Rows(0).Cells("Name")
        End Using
        Assert.Equal("Rome", Saved().Single(Function(p) p.ID = 1).City)
    End Sub

    <Fact>
    Public Sub ButtonsChangeCityAndSave()
        Using form = OpenLinqFrm()
            form.Button1.PerformClick()
            Assert.All(Saved(), Sub(p) Assert.Equal("Turin", p.City))
            form.Button2.PerformClick()
            Assert.All(Saved(), Sub(p) Assert.Equal("Milan", p.City))
            form.Button3.PerformClick()
            Assert.Equal({"New York", "Milan", "Milan", "Milan"}, Saved().Select(Function(p) p.City))
        End Using
    End Sub

    <Fact>
    Public Sub Button3TellsAndSavesNothingWhenTwoNamesContainJohn()
        Dim people = Saved()
        Dim adapter As New TECHNETDataSetTableAdapters.PeopleTableAdapter
        people.Single(Function(p) p.ID = 2).Name = "Mario Johnson"
        adapter.Update(people)
        Dim told = False
        Using form = OpenLinqFrm(), closer As New Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
            ' The message box's modal loop runs this timer: close the box as a user would.
            AddHandler closer.Tick, Sub()
                                        Dim box = Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Last()
                                        told = box IsNot form
                                        If told Then box.Close()
                                    End Sub
            form.Button3.PerformClick()
        End Using
        Assert.True(told)
        Assert.DoesNotContain("New York", Saved().Select(Function(p) p.City))
    End Sub

    <Fact>
    Public Sub Form2ListsEveryNameByName()
        Using form As New Form2
            form.Show()
            Assert.Equal(Saved().Select(Function(p) p.Name), form.ComboBox1.Items.Cast(Of Object).Select(Function(item) form.ComboBox1.GetItemText(item)))
        End Using
    End Sub
End Class

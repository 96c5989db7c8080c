Public Class LinqFrm
    Dim myDS As New TECHNETDataSet
    Dim myTB As New TECHNETDataSetTableAdapters.PeopleTableAdapter

    Private Sub LinqFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' caricamento dati
        myTB.Fill(myDS.People)

        '******************  DATAGRIDVIEW - LINQ ****************************
        ' Linq con metodi

        DataGridView1.DataSource = myDS.People.Where(Function(pr) pr.Name Like ("John*")).ToList

        '********************** COMBOBOX - LINQ ****************************
        ' Linq con metodi
        ComboBox1.DataSource = myDS.People.Select(Function(pr) pr.Name).ToList

    End Sub

    Private Sub DataGridView1_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellValidated

        ' Runs after every validated cell, even unchanged ones; Update sends only rows with
        ' pending changes.
        myTB.Update(myDS.People)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Modifica dei dati con Linq e le espressioni:

        ' E' anche possibile salvare l'espressione Linq in una variabile
        ' (in questo caso IEnumerable) ed usarla nel loop. Ciò è utile quando
        ' l'espressione Linq è lunga e complessa
        Dim MyEnum = From p In myDS.People Select p
        For Each pr In MyEnum
            ' Each assignment only changes the local row; nothing reaches the database until
            ' Update.
            pr.City = "Turin"
        Next
        myTB.Update(myDS.People)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Modifica dei dati con Linq e metodi (ForEach):
        'cioè, senza il ForEach
        Dim e2 = From p In myDS.People Select p
        ' ToList is needed because ForEach is a List method, not a LINQ one.
        e2.ToList.ForEach(Sub(x) x.City = "Milan")
        myTB.Update(myDS.People)

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Modifica dei dati con Linq e i metodi (singolo record)

        Dim row As TECHNETDataSet.PeopleRow
        ' Single throws unless exactly one name contains "John" (Contains is case-sensitive); the
        ' user is then told and nothing is saved.
        Try
            row = myDS.People.Single(Function(x) (x.Name.Contains("John") = True))
        Catch ex As InvalidOperationException
            MessageBox.Show(ex.Message)
            Return
        End Try
        row.City = "New York"
        myTB.Update(myDS.People)

    End Sub
End Class

''' <summary>
''' Loads the People table into this form's own dataset when the form opens and binds it to
''' ComboBox1.
''' </summary>
Public Class Form2
    Dim myDS As New TECHNETDataSet
    Dim myTB As New TECHNETDataSetTableAdapters.PeopleTableAdapter


    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        myTB.Fill(myDS.People)

        ComboBox1.DataSource = myDS.People

        ' Each list item stays a whole row, and only its Name text is displayed.
        ComboBox1.DisplayMember = myDS.People.NameColumn.ColumnName

    End Sub
End Class

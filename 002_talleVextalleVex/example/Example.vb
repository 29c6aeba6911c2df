''' <summary>
''' A calling program's part: a form with a Listview of planets, sorted by a click on a column
''' header, saved to a CSV file and loaded back from it through its context menu.
''' </summary>
Public Class Example
    Inherits Form

    Private WithEvents Planets As talleVex.talleVex.Listview
    Private ReadOnly CsvFile As String = Path.Combine(Path.GetTempPath(), "planets.csv")

    Public Sub New()
        Text = "Listview example"
        ClientSize = New Size(300, 150)
        Planets = New talleVex.talleVex.Listview(Me, 0, 0, 300, 150)
        Planets.SetRowColor(Color.White, Color.LightGray)
        Planets.AddColumn("Name", 120, 0, True, "nvarchar(30)")
        Planets.AddColumn("Mass [jup]", 80, 1, True, "float")
        Planets.AddColumn("Period [d]", 80, 1, True, "float")
        Planets.AddRow("51 Peg b", "0.468", "4.23077")
        Planets.AddRow("HD 209458 b", "0.69", "3.52475")
        Planets.AddRow("14 Her b", "4.64", "1773.4")
        Planets.SortColumn(0, True)
        Planets.AddContextMenu("Save CSV")
        Planets.AddContextMenu("Load CSV")
    End Sub

    Private Sub Planets_ColumnClick(sender As Object, e As EventArgs) Handles Planets.ColumnClick
        Planets.SortColumn(Planets.SelectedColumn, True)
    End Sub

    Private Sub Planets_ContextClick(sender As Object, e As EventArgs) Handles Planets.ContextClick
        If Planets.SelectedContextText = "Save CSV" Then
            Planets.SaveCSV(CsvFile, ","c, True)
        ElseIf File.Exists(CsvFile) Then
            Planets.RemoveAllRows()
            Planets.LoadCSV(CsvFile, ","c, True, False)
        End If
    End Sub

    Public Shared Sub Main()
        Application.Run(New Example())
    End Sub
End Class

Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' MainWindow.Connect.vb stands in for the XAML compiler's Connect, so the connection ids that the
''' compiler gives MainWindow.xaml must name the same fields, types and events, id for id.
''' </summary>
Public Class LayoutTests

    <Fact>
    Public Sub XamlIdsMatchConnect()
        Dim source As String = Path.Combine(RepositoryRoot(), "src")
        Dim generated As String = Directory.GetFiles(Path.Combine(source, "obj"), "MainWindow.g.vb", SearchOption.AllDirectories).
            OrderByDescending(Function(file) System.IO.File.GetLastWriteTimeUtc(file)).FirstOrDefault()
        Assert.True(generated IsNot Nothing, "build src/EPDGraphicLib.vbproj first: no MainWindow.g.vb under src/obj")

        Dim expected As List(Of String) = Connections(Path.Combine(source, "MainWindow.Connect.vb"))
        Assert.Equal(128, expected.Count)
        Assert.Equal(expected, Connections(generated))
    End Sub

    ''' <summary>
    ''' One entry per connection id of a Connect method: the id, the field it sets with its type,
    ''' and every handler it adds, with white space and comments left out.
    ''' </summary>
    Private Shared Function Connections(file As String) As List(Of String)
        Dim code As String = String.Join(vbLf, System.IO.File.ReadAllLines(file).Where(Function(line) Not line.Trim().StartsWith("'") AndAlso Not line.Trim().StartsWith("#")))
        code = Regex.Replace(code, "[ \t]+", "")
        Dim result As New List(Of String)
        For Each block As Match In Regex.Matches(code, "If\(connectionId=(\d+)\)Then(.*?)Return", RegexOptions.Singleline)
            Dim parts As IEnumerable(Of String) = Regex.Matches(block.Groups(2).Value, "Me\.\w+=CType\(target,[\w.]+\)|AddHandler.+").Cast(Of Match)().Select(Function(part) part.Value)
            result.Add(block.Groups(1).Value & ": " & String.Join(" ", parts))
        Next
        Return result
    End Function

    Private Shared Function RepositoryRoot() As String
        Dim folder As New DirectoryInfo(AppContext.BaseDirectory)
        Do Until System.IO.File.Exists(Path.Combine(folder.FullName, "src", "MainWindow.Connect.vb"))
            folder = folder.Parent
        Loop
        Return folder.FullName
    End Function
End Class

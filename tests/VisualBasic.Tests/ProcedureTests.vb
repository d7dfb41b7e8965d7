''' <summary>
''' Tests the VB procedures by calling them directly as ordinary methods: Levenshtein through its
''' ByRef result, HelloWorld by its return value, and the spHelloWorld procedures by capturing what
''' they write to the console and splitting it into non-empty lines.
''' </summary>
Public Class ProcedureTests
    <Fact>
    Public Sub LevenshteinCountsEditsAndAnEmptyStringGivesTheOthersLength()
        Dim distance As SqlInt32
        ' "kitten" to "sitting" needs two substitutions (k→s, e→i) and one insertion (g), hence 3.
        spLevenshteinVB.StoredProcedures.Levenshtein("kitten", "sitting", distance)
        Assert.Equal(3, distance.Value)
        spLevenshteinVB.StoredProcedures.Levenshtein("", "abcd", distance)
        Assert.Equal(4, distance.Value)
        spLevenshteinVB.StoredProcedures.Levenshtein("abc", "", distance)
        Assert.Equal(3, distance.Value)
    End Sub

    <Fact>
    Public Sub HelloWorldReturnsTheGreeting()
        Assert.Equal("Hello World!", HelloWorldNameSpace2.HelloWorldClass.HelloWorld())
    End Sub

    Private Shared Function PipeOutput(procedure As Action) As String()
        Dim writer As New StringWriter()
        Dim console = System.Console.Out
        System.Console.SetOut(writer)
        Try
            procedure()
        Finally
            ' Restoring in Finally keeps later tests writing to the real console even if the
            ' procedure throws.
            System.Console.SetOut(console)
        End Try
        Return writer.ToString().Split(Environment.NewLine, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Public Sub SpHelloWorldSendsTheMessageAndTheOthersAResultSet()
        Assert.Equal({"Hello World!"}, PipeOutput(AddressOf HelloWorldNameSpace2.HelloWorldClass.spHelloWorld))
        ' Index 1 expects the greeting on the second non-empty printed line, after whatever the
        ' procedure writes first.
        Assert.Equal("Hello World!", PipeOutput(AddressOf HelloWorldNameSpace2.HelloWorldClass.spHelloWorld2)(1))
        Assert.Equal("Hello World!", PipeOutput(AddressOf HelloWorldNameSpace2.HelloWorldClass.spHelloWorld3)(1))
    End Sub
End Class

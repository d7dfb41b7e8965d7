' Returns a fixed greeting from a scalar function and three procedures; the procedures show three
' ways to reach the caller through the context pipe: a sent message, a command the pipe executes,
' or a forwarded reader.
Imports System.Data.Sql
Imports System.Data.SqlServer

Public Class HelloWorldClass
    <SqlFunction()> _
    Public Shared Function HelloWorld() As String
        Return "Hello World!"
    End Function


    <SqlProcedure()> _
    Public Shared Sub spHelloWorld()
        Dim pipe As SqlPipe = _
            SqlContext.GetPipe()
        Dim command As SqlCommand = SqlContext.GetCommand
        pipe.Send("Hello World!")
    End Sub

    <SqlProcedure()> _
    Public Shared Sub spHelloWorld2()
        Dim pipe As SqlPipe = _
            SqlContext.GetPipe()
        Dim command As SqlCommand = SqlContext.GetCommand
        command.CommandText = "SELECT 'Hello World!'"
        pipe.Execute(command)
    End Sub

    <SqlProcedure()> _
    Public Shared Sub spHelloWorld3()
        Dim pipe As SqlPipe = _
            SqlContext.GetPipe()
        Dim command As SqlCommand = SqlContext.GetCommand
        command.CommandText = "SELECT 'Hello World!'"
        Dim reader As SqlDataReader = command.ExecuteReader()
        pipe.Send(reader)
        ' The reader is closed only after the pipe has sent it.
        reader.Close()
    End Sub


End Class

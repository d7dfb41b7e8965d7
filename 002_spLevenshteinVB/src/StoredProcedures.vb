' Computes the edit distance between two SQL strings by filling a table in which each cell holds
' the fewest edits between two prefixes. The bottom-right cell is returned through the ByRef
' output, and Minimum picks the cheapest move for each cell.
Imports System
Imports System.Data.Sql
Imports System.Data.SqlTypes

Public Class StoredProcedures
    Private Shared Function Minimum(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer) As Integer
        Minimum = a
        If b < Minimum Then Minimum = b
        If c < Minimum Then Minimum = c
    End Function

    <SqlProcedure()> _
    Public Shared Sub Levenshtein(ByVal s As SqlString, ByVal t As SqlString, ByRef LD As SqlInt32)
        Dim cost As Integer
        Dim d As Integer(,)
        Dim i As Integer
        Dim j As Integer
        Dim m As Integer
        Dim n As Integer
      Dim strI As String
      Dim strJ As String
      m = Len(s.ToString)
      n = Len(t.ToString)
      ' With one string empty, the distance is the other's length, so "" and "abc" give 3.
      If m = 0 Then
         LD = n
         Exit Sub
      End If
      If n = 0 Then
         LD = m
         Exit Sub
      End If
      ' Row 0 and column 0 hold the cost of editing to an empty prefix.
      ReDim d(m, n)
      For i = 0 To m
         d(i, 0) = i
      Next
      For j = 0 To n
         d(0, j) = j
      Next
      For i = 1 To m
         strI = Mid$(s.ToString, i, 1)
         For j = 1 To n
            strJ = Mid$(t.ToString, j, 1)
            If strI = strJ Then
               cost = 0
            Else
               cost = 1
            End If
            ' Deletion, insertion or substitution: for "cat" and "cut", d(2,2) = min(2, 2, 0+1) =
            ' 1.
            d(i, j) = Minimum(d(i - 1, j) + 1, d(i, j - 1) + 1, d(i - 1, j - 1) + cost)
         Next
      Next
      LD = d(m, n)
      Erase d
    End Sub
End Class

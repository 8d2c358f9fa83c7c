Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>
    ''' Search conditions (field, operator, value, conjunction) that a BLL turns into a WHERE clause
    ''' with every value as a parameter.
    ''' </summary>
    Public Class Criteria
        Private ReadOnly _items As New List(Of Object())

        Public Sub Clear()
            _items.Clear()
        End Sub

        Public Sub Add(ByVal field As String, ByVal op As String, ByVal value As Object, ByVal conjunction As String)
            _items.Add(New Object() {field, op, value, conjunction})
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return _items.Count
            End Get
        End Property

        ''' <summary>
        ''' The conditions joined by their conjunctions, the values added to values as @p0, @p1...
        ''' LIKE matches the value anywhere in the field; a Date compares as a date.
        ''' </summary>
        Public Function ToSql(ByVal values As List(Of Object)) As String
            Dim sql As String = ""
            For Each item As Object() In _items
                Dim field As String = item(0), name As String = "@p" & values.Count
                If sql <> "" Then sql &= " " & item(3) & " "
                If TypeOf item(2) Is Date Then
                    sql &= "date(" & field & ") " & item(1) & " " & name
                    values.Add(CDate(item(2)).ToString("yyyy-MM-dd"))
                ElseIf item(1) = "LIKE" Then
                    sql &= field & " LIKE " & name
                    values.Add("%" & item(2) & "%")
                Else
                    sql &= field & " " & item(1) & " " & name
                    values.Add(item(2))
                End If
            Next
            Return sql
        End Function
    End Class
End Namespace

' Runs one query on a SQL Server connection with statistics enabled, prints every name and value
' in the connection's statistics dictionary, then resets them; errors print their message and
' stack trace, and the connection is disposed either way.
Imports System.Data.SqlClient

Module Module1

    <STAThread()> _
    Sub Main()
        Dim con As New System.Data.SqlClient.SqlConnection _
            ("server=.;integrated security=sspi;database=AdventureWorks")
        Try
            con.Open()
            ' Enable statistics.
            con.StatisticsEnabled = True

            Dim cmd As New System.Data.SqlClient.SqlCommand _
                    ("select * from person.ContactType", con)
            Dim i As System.Collections.IDictionaryEnumerator
            ' Executing before retrieval lets the counters reflect this query.
            Dim r As System.Data.SqlClient.SqlDataReader = cmd.ExecuteReader()

            ' Statistics can be retrieved at any time.
            Dim hash As IDictionary = con.RetrieveStatistics()
            i = hash.GetEnumerator()
            While (i.MoveNext())
                Console.WriteLine("{0} : {1}", i.Key, i.Value)
            End While

            con.ResetStatistics()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Console.WriteLine(ex.StackTrace)
        Finally
            con.Dispose()
        End Try

        ' Waits for Enter so the output stays visible.
        Console.ReadLine()
    End Sub

End Module

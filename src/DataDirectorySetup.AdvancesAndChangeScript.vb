' Repairs advance-invoice tax rows whose base is negative, and runs a one-time SQL script from a
' file in the application folder. Both routines reuse the caller's SQLite command, replacing its
' text and parameters, and show any error in a message box.
Imports System.Data.SQLite
Imports System.IO

Partial Public Class DataDirectorySetup

    Private Function ProvijeraAvansi(dbkomanda As SQLiteCommand) As Byte
        Try
            dbkomanda.CommandText = "SELECT ID, IDAvans FROM AvansRacunPorezi WHERE Osnovica <0"
            Dim Avansi As New DataTable("Avansi")
            With Avansi.Columns
                .Add("ID", GetType(System.Int32))
                .Add("IDAvans", GetType(System.Int32))
             End With
            ' Rows are buffered and the reader closed before the same command is reused for the
            ' UPDATE.
            Dim dataReader = dbkomanda.ExecuteReader()
            With dataReader
                Do While .Read = True
                    Avansi.Rows.Add(dataReader.Item(0), dataReader.Item(1))
                Loop
                .Close()
            End With
            ' Clears parameters left on the shared command; the loop then fills @ID and @IDAvans
            ' by position.
            dbkomanda.Parameters.Clear()
            dbkomanda.Parameters.Add(New SQLiteParameter("@ID", DbType.Int32))
            dbkomanda.Parameters.Add(New SQLiteParameter("@IDAvans", DbType.Int32))
            ' The negative base becomes total minus positive bases. For example, Ukupno 1000 with
            ' positive bases 500 and 300 gives 200. With no positive bases, Osnovica becomes
            ' Ukupno.
            dbkomanda.CommandText = "UPDATE AvansRacunPorezi  SET Osnovica = " & _
                "(SELECT Ukupno FROM AvansRacun WHERE ID = @IDAvans) - IFNULL((SELECT SUM(Osnovica) FROM AvansRacunPorezi T1 WHERE T1.IDAvans = @IDAvans AND Osnovica >0), 0) WHERE ID = @ID"
            ' Rows update in read order. A row made positive here counts toward later negative
            ' rows of the same advance.
            For i = 0 To Avansi.Rows.Count - 1
                dbkomanda.Parameters(0).Value = Avansi.Rows(i)(0)
                dbkomanda.Parameters(1).Value = Avansi.Rows(i)(1)
                dbkomanda.ExecuteNonQuery()
            Next
        Catch ex As Exception
            ' An error stops the remaining rows, and rows already updated stay changed.
            MsgBox(ex.Message)
        End Try
    End Function
    Private Function Promijene(_AppPath As String, dbkomanda As SQLiteCommand) As Byte
        If File.Exists(_AppPath & "/Promijene.txt") = True Then
            Try
                Dim fStream As New FileStream(_AppPath & "/Promijene.txt", FileMode.Open)
                Dim sRead As New StreamReader(fStream)
                Dim pSQL As String = sRead.ReadToEnd
                sRead.Close()
                fStream.Close()
                ' The whole file becomes one command text.
                dbkomanda.CommandText = pSQL
                dbkomanda.ExecuteNonQuery()
                ' The file is deleted only after the script succeeds; an exception leaves it in
                ' place.
                File.Delete(_AppPath & "/Promijene.txt")
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Function
End Class

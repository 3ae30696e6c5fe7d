Public Class AccessInterface

    Private Shared Sub getDBData(ByVal dbpath As String, ByRef dbName As String, ByRef basePath As String)
        ' Takes the text after the last backslash, e.g. "C:\data\a.mdb" gives "a.mdb". A path
        ' without a backslash gives the whole string as the name.
        dbName = dbpath.Split("\"c)(dbpath.Split("\"c).GetLength(0) - 1)
        ' Keeps the trailing backslash, so the folder is "C:\data\" and a file name can be
        ' appended directly.
        basePath = dbpath.Substring(0, dbpath.Length - dbName.Length)
    End Sub

	Public Shared Sub CompactDatabase(ByVal dbFullPath As String)
        Dim path As String = ""
        Dim dbe As DAO.DBEngine
		Dim name As String = ""

		'Compaction cannot be carried out inside the current DB,
		'so the DB is compacted into a temp file (TMP1.MDB), which
		'at the end of the operation replaces the original DB file

		dbe = New DAO.DBEngineClass

		Try

            getDBData(dbFullPath, name, path)

			Dim tempPath As String = path & Globals.TEMP_DB_NAME

			'File TMP1.mdb is deleted if existing
			If System.IO.File.Exists(tempPath) Then
				System.IO.File.Delete(tempPath)
			End If

			dbe.CompactDatabase(dbFullPath, tempPath)

			' If no temp file was produced, the original is kept and Move throws.
			If System.IO.File.Exists(tempPath) Then

				'Original database file is deleted
				System.IO.File.Delete(dbFullPath)

			End If

			'Temp path is renamed
            System.IO.File.Move(tempPath, dbFullPath)

		Catch ex As Exception

            ' The original exception's full text goes into the message; it is not kept as
            ' InnerException.
            Throw New Exception(String.Format(My.Resources.Messaggi.msgDBCompactError_P1, ex.ToString))

		End Try

    End Sub

    Public Shared Sub CompactDatabase(ByVal dbOrigPath As String, ByVal dbDestPath As String)

        Dim dbe As DAO.DBEngine

        'Compaction cannot be carried out inside the current DB,
        'so the DB is compacted into the destination file, which
        'at the end of the operation replaces the original DB file

        dbe = New DAO.DBEngineClass

        Try

            ' The destination must not exist beforehand, and it is gone after the final Move.
            dbe.CompactDatabase(dbOrigPath, dbDestPath)

            If System.IO.File.Exists(dbOrigPath) Then

                'Original database file is deleted
                System.IO.File.Delete(dbOrigPath)

            End If

            'Destination path is renamed
            System.IO.File.Move(dbDestPath, dbOrigPath)

        Catch ex As Exception

            Throw New Exception(String.Format(My.Resources.Messaggi.msgDBCompactError_P1, ex.ToString))

        End Try

    End Sub


End Class

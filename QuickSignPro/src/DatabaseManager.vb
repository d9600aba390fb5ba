' Creates, checks and upgrades the VistaDB database file that holds the application's tables.
' CreateQSDB replaces any existing file and issues one CREATE statement per table, remembering
' which table is in progress so an error message can name it. VerifyDB only confirms that the file
' exists. UpgradeDB opens an existing file and acts on the exact version string it is given. For
' one version it rebuilds tbl_images around an identity key. For any other it moves tbl_images
' back to a file_name key, adds missing tables and columns, and widens text columns. Results come
' back as a DBResult or a Boolean rather than as exceptions.
Imports CCMServerLib 'clsDBI
Imports VistaDB
Imports VistaDB.DDA
Imports VistaDB.Provider
Imports System.IO
Imports System.Data.SqlTypes
Imports System.Data
Imports EvlaLia


Public Class DatabaseManager
    ''' <summary>
    ''' Success starts False, so each function that returns a DBResult sets it explicitly. ErrorMsg
    ''' starts empty.
    ''' </summary>
    Public Class DBResult
        Public Success As Boolean
        Public ErrorMsg As String

        Public Sub New()
            Success = False
            ErrorMsg = ""
        End Sub
    End Class

    ''' <summary>
    ''' Any existing file at the path is deleted first, so calling this on a live database discards
    ''' its data.
    ''' </summary>
    Public Shared Function CreateQSDB(ByVal DBFileName As String) As DBResult
        Dim strCurrentTableName As String
        Dim TableNames As New List(Of String) ' this is where we'll store the names for our list of tables
        Dim myResult As New DBResult
        myResult.Success = True
        myResult.ErrorMsg = ""

        strCurrentTableName = ""
        Try
            ' If the delete throws, for example because the file is in use, the function returns
            ' before any connection is made.
            If File.Exists(DBFileName) Then File.Delete(DBFileName)
        Catch ex As Exception
            myResult.Success = False
            myResult.ErrorMsg = ex.Message
            Return myResult
        End Try

        ' The connection gets no connection string. The target file is named inside the CREATE
        ' DATABASE statement instead.
        Using conDB As New VistaDB.Provider.VistaDBConnection()
            Using cmdDB As VistaDB.Provider.VistaDBCommand = New VistaDBCommand("", conDB)
                Try
                    ' An empty name tells the catch block that creating the database itself
                    ' failed, not a table.
                    strCurrentTableName = ""
                    ' Single quotes in the path are doubled so the quoted literal stays intact, so
                    ' C:\db\o'k.vdb becomes 'C:\db\o''k.vdb'.
                    cmdDB.CommandText = "CREATE DATABASE '" & Replace(DBFileName, "'", "''") & "';"
                    cmdDB.ExecuteNonQuery()

                    ' Each step sets strCurrentTableName before running its statement, so a
                    ' failure is reported against that table. Once a step fails, the steps after
                    ' it do not run.
                    strCurrentTableName = "tbl_player_info" 'create the tbl_player_info
                    TableNames.Add(strCurrentTableName)
                    cmdDB.CommandText = "CREATE TABLE tbl_player_info ( player_mac varchar(12) NOT NULL, player_ip varchar(15), player_port int default 0, player_name varchar(64), description varchar(1024), custom_field_1 varchar(128), custom_field_2 varchar(128), download_schedule text, content_name varchar(64), player_type varchar(32), existing_files text, media_playlist text, browser_playlist text, resolution varchar(32), sync char(1), loaded_layout varchar(64), pl_changed char(1), layout_changed char(1), PRIMARY KEY (player_mac)) "
                    cmdDB.ExecuteNonQuery()

                    strCurrentTableName = "tbl_playlist_info" 'create tbl_playlist_info
                    TableNames.Add(strCurrentTableName)
                    cmdDB.CommandText = "CREATE TABLE tbl_playlist_info (playlist_name varchar(64) NOT NULL,description varchar(1024),media_playlist text,browser_playlist text,preview_id varchar(32),PRIMARY KEY(playlist_name))"
                    cmdDB.ExecuteNonQuery()

                    strCurrentTableName = "tbl_schedule_info" 'create tbl_schedule_info
                    TableNames.Add(strCurrentTableName)
                    ' schedule_id is an identity column that starts at 1 and steps by 1, so
                    ' inserts leave its value to the database.
                    cmdDB.CommandText = "CREATE TABLE tbl_schedule_info ( schedule_id int NOT NULL IDENTITY(1,1), content_name varchar(64), playlist_name varchar(64), schedule_data text, isDefault char(1), start_date DateTime, PRIMARY KEY (schedule_id))"
                    cmdDB.ExecuteNonQuery()

                    strCurrentTableName = "tbl_media"
                    ' create tbl_media
                    TableNames.Add(strCurrentTableName)
                    ' Media entries are keyed by file_name, so two files with the same name cannot
                    ' both be stored.
                    cmdDB.CommandText = "CREATE TABLE tbl_media ( file_name varchar(256) NOT NULL, file_path varchar(512), use_system_server char(1), media_server varchar(512), media_type varchar(16), media_size int, description varchar(1024), preview_path varchar(512), preview_enable char(1), media_hr_size varchar(16), media_account varchar(128), preview_id varchar(32), duration int, PRIMARY KEY (file_name))"
                    cmdDB.ExecuteNonQuery()

                    strCurrentTableName = "tbl_template" 'create tbl_template
                    TableNames.Add(strCurrentTableName)
                    cmdDB.CommandText = "CREATE TABLE tbl_template ( template_name varchar(64), description varchar(1024), template_data text, template_base text, preview_id varchar(32), PRIMARY KEY (template_name))"
                    cmdDB.ExecuteNonQuery()

                    ' The two log tables use identity keys and are not added to TableNames.
                    strCurrentTableName = "tbl_player_log"
                    cmdDB.CommandText = "CREATE TABLE tbl_player_log ( log_id int NOT NULL IDENTITY(1,1), player_id varchar(12), log_type int, timestamp DateTime, message varchar(256), rec_timestamp DateTime, PRIMARY KEY (log_id))"
                    cmdDB.ExecuteNonQuery()

                    strCurrentTableName = "tbl_download_log"
                    cmdDB.CommandText = "CREATE TABLE tbl_download_log ( log_id int NOT NULL IDENTITY(1,1), player_id varchar(32) NOT NULL, file_name varchar(128), file_size int, timestamp DateTime, PRIMARY KEY (log_id))"
                    cmdDB.ExecuteNonQuery()


                    strCurrentTableName = "tbl_sys_config" 'create the option table
                    TableNames.Add(strCurrentTableName)
                    cmdDB.CommandText = "CREATE TABLE tbl_sys_config ( config_id int NOT NULL IDENTITY(1,1), email_smtp_server varchar(128), email_from_addr varchar(128), email_enabled char(1), ftp_server varchar(128), ftp_username varchar(64), ftp_password varchar(32), ftp_local_path varchar(128), db_location varchar(128), days_keep_control_log int, mib_path varchar(128), db_backup_path varchar(128), db_pack_days int, db_backup_days int, scan_minutes int, log_repository varchar(128), snmp_ver_string varchar(128), snmp_username varchar(32), snmp_password varchar(32), snmp_community  varchar(32), snmp_timeout int, snmp_max_retries int, automode_enabled char(1), max_downloads int,PRIMARY KEY ( config_id ))"
                    cmdDB.ExecuteNonQuery()

                    strCurrentTableName = "tbl_images"
                    TableNames.Add(strCurrentTableName)
                    ' tbl_images repeats tbl_media's columns in the same order but without
                    ' duration, which lets the images grid reuse the DTMedia indices. UpgradeDB
                    ' recreates the table with this same statement.
                    cmdDB.CommandText = "CREATE TABLE tbl_images( file_name varchar(256) NOT NULL, file_path varchar(512), use_system_server char(1), media_server varchar(512), media_type varchar(16), media_size int, description varchar(1024), preview_path varchar(512), preview_enable char(1), media_hr_size varchar(16), media_account varchar(128), preview_id varchar(32), PRIMARY KEY (file_name))"
                    cmdDB.ExecuteNonQuery()

                    strCurrentTableName = "tbl_channel_info" 'create tbl_channel_info
                    TableNames.Add(strCurrentTableName)
                    ' These four columns are the ones the channels grid displays.
                    cmdDB.CommandText = "CREATE TABLE tbl_channel_info ( channel_name varchar(64), channel_type varchar(32), description varchar(1024), channel_data varchar(1024), PRIMARY KEY (channel_name))"
                    cmdDB.ExecuteNonQuery()

                    strCurrentTableName = "tbl_button_configs"
                    TableNames.Add(strCurrentTableName)
                    ' UpgradeDB creates this table and tbl_schedules with identical statements
                    ' when an older file lacks them, so the two copies of each statement must stay
                    ' in step.
                    cmdDB.CommandText = "CREATE TABLE tbl_button_configs ( config_name varchar(64), description varchar(1024), config_data text, PRIMARY KEY (config_name))"
                    cmdDB.ExecuteNonQuery()

                    strCurrentTableName = "tbl_schedules"
                    TableNames.Add(strCurrentTableName)
                    cmdDB.CommandText = "CREATE TABLE tbl_schedules (schedule_name varchar(64) NOT NULL,description varchar(1024),schedule_data text,PRIMARY KEY(schedule_name))"
                    cmdDB.ExecuteNonQuery()

                Catch ex2 As Exception
                    If (strCurrentTableName.Length <> 0) Then
                        If (strCurrentTableName = "prefill") Then
                            myResult.ErrorMsg = "Error adding row to tbl_last_update!" + vbCrLf
                        Else
                            myResult.ErrorMsg = "Error creating table " & strCurrentTableName & "!" & vbCrLf
                        End If
                    Else
                        myResult.ErrorMsg = "Error creating database " & DBFileName & "!" & vbCrLf
                    End If
                    ' The provider's own message is appended after the line that names the failed
                    ' step.
                    myResult.ErrorMsg += ex2.Message
                    myResult.Success = False
                End Try
                conDB.Close()
            End Using
        End Using

        Return myResult
    End Function

    ''' <summary>
    ''' Only checks that the file exists. It does not open the file or inspect its tables.
    ''' </summary>
    Public Shared Function VerifyDB(ByVal DBFileName As String) As DBResult
        Dim strCurrentTableName As String
        Dim TableNames As New List(Of String) ' this is where we'll store the names for our list of tables
        Dim myResult As New DBResult


        myResult.Success = True
        myResult.ErrorMsg = ""

        strCurrentTableName = ""
        Try
            ' File.Exists returns False rather than throwing for an invalid path or a folder it
            ' cannot read, so a missing file and an unreachable one report the same message.
            If Not File.Exists(DBFileName) Then
                myResult.Success = False
                myResult.ErrorMsg = "Database file does not exist"
            End If
        Catch ex As Exception
            myResult.Success = False
            myResult.ErrorMsg = ex.Message
        End Try

        If Not myResult.Success Then Return myResult

        Return myResult
    End Function

    ''' <summary>
    ''' Returns False when the file is missing or a step fails. Otherwise it returns True, including
    ''' when tbl_images is skipped because it reports no columns.
    ''' </summary>
    Public Shared Function UpgradeDB(ByVal DBFullName As String, ByVal appProductVersion As String) As Boolean
        Dim RetOK As Boolean = True
        Dim cnString As String
        Dim DBi As CCMServerLib.IDBI

        Try
            ' A missing file returns False before any connection or wrapper is created.
            If Not File.Exists(DBFullName) Then Return False
        Catch ex As Exception
            Return False
        End Try

        cnString = "Data Source=" + DBFullName
        ' The table wrappers read and write through DBi, while the DROP, CREATE and ALTER
        ' statements run on conDB. Both use the same Data Source string.
        DBi = New DBILocal(cnString)

        Using conDB As New VistaDB.Provider.VistaDBConnection(cnString)
            Using cmdDB As VistaDB.Provider.VistaDBCommand = New VistaDBCommand("", conDB)
                Try
                    If appProductVersion = "1.0.1.0" Then
                        'To fix bug in this version where missing field

                        conDB.Open()
                        Dim strErr As String = ""
                        Dim tblSchema As IVistaDBTableSchema = conDB.GetTableSchema("tbl_images")
                        ' An empty tbl_images schema jumps to CloseAndReturn, which closes the
                        ' connection and returns True with nothing changed.
                        If tblSchema.ColumnCount = 0 Then GoTo CloseAndReturn 'commit : bad hack that we have to do this
                        ' A first column other than file_id means the table still has the
                        ' file_name-keyed layout, which this branch replaces with an
                        ' identity-keyed one.
                        If tblSchema.Item(0).Name <> "file_id" Then

                            'make changes here and then commit at the end
                            Dim DTIO As New DTImagesOLD(DBi)
                            ' The old rows are loaded into memory before the DROP so they can be
                            ' copied into the new table. If loading fails, nothing is dropped and
                            ' the result is False.
                            If Not DTIO.Fill(strErr) Then
                                RetOK = False
                                GoTo CloseAndReturn 'commit : bad hack that we have to do this
                            End If

                            cmdDB.CommandText = "DROP TABLE tbl_images"
                            cmdDB.ExecuteNonQuery()

                            cmdDB.CommandText = "CREATE TABLE tbl_images( file_id int NOT NULL IDENTITY(1,1), file_name varchar(256), file_path varchar(512), use_system_server char(1), media_server varchar(512), media_type varchar(16), media_size int, description varchar(1024), preview_path varchar(512), preview_enable char(1), media_hr_size varchar(16), media_account varchar(128), preview_id varchar(32), PRIMARY KEY (file_id))"
                            cmdDB.ExecuteNonQuery()

                            'Copy the table data 
                            Dim newDTI As New DTImages(DBi)
                            ' Only the values at positions 0, 1, 5, 9 and 11 of each old row are
                            ' copied. The other columns start empty, and the identity assigns
                            ' file_id.
                            For Each myr As DataRow In DTIO.Table.Rows

                                Dim newRow As DataRow = newDTI.Table.NewRow
                                newRow.Item(DTMedia.cIndex.file_name) = myr.Item(0)
                                newRow.Item(DTMedia.cIndex.file_path) = myr.Item(1)
                                newRow.Item(DTMedia.cIndex.media_size) = myr.Item(5)
                                newRow.Item(DTMedia.cIndex.preview_path) = myr.Item(9)
                                newRow.Item(DTMedia.cIndex.media_hr_size) = myr.Item(11)
                                newDTI.Table.Rows.Add(newRow)

                            Next
                            ' By this point the old table is already dropped and recreated. On a
                            ' write failure the pending rows are discarded in memory and the
                            ' result is False.
                            If Not newDTI.ApplyChangesToDB(strErr) Then
                                CodeProject.Dialog.MsgBox.Show(Main, "database error! " + strErr, "")
                                newDTI.Table.RejectChanges()
                                RetOK = False
                            End If


                        End If

                    Else
                        'Need to upgrade from 1.1.0.0 to 1.1.1.0

                        conDB.Open()
                        Dim strErr As String = ""
                        Dim tblSchema As IVistaDBTableSchema = conDB.GetTableSchema("tbl_images")
                        ' A nonzero column count converts to True. An empty schema skips the
                        ' tbl_images rebuild, but the later steps still run.
                        If tblSchema.ColumnCount Then
                            ' A first column named file_id marks the identity-keyed layout, and
                            ' this rebuild restores the file_name key that CreateQSDB uses.
                            If tblSchema.Item(0).Name = "file_id" Then
                                'old table upgrade to new
                                'Note: can remove this if statement after we upgrade to new post 1.1.1.0 release
                                Dim DTImagesDumb As New DTImagesDumb(DBi)
                                ' A failed load skips the rebuild and leaves tbl_images untouched,
                                ' but the remaining steps still run.
                                If Not DTImagesDumb.Fill(strErr) Then
                                    RetOK = False 'corrupt database
                                Else
                                    cmdDB.CommandText = "DROP TABLE tbl_images"
                                    cmdDB.ExecuteNonQuery()

                                    cmdDB.CommandText = "CREATE TABLE tbl_images( file_name varchar(256) NOT NULL, file_path varchar(512), use_system_server char(1), media_server varchar(512), media_type varchar(16), media_size int, description varchar(1024), preview_path varchar(512), preview_enable char(1), media_hr_size varchar(16), media_account varchar(128), preview_id varchar(32), PRIMARY KEY (file_name))"
                                    cmdDB.ExecuteNonQuery()

                                    ' file_name becomes the primary key, so only the first row for
                                    ' each name is kept. For example, old rows (1, a.jpg), (2,
                                    ' a.jpg) and (3, b.png) become a.jpg taken from row 1, plus
                                    ' b.png.
                                    Dim uniqueKeyList As New List(Of String)
                                    Dim newDTI As New DTImages(DBi)
                                    For Each myr As DataRow In DTImagesDumb.Table.Rows

                                        Dim newRow As DataRow = newDTI.Table.NewRow
                                        Dim key As String

                                        ' Each column position is one higher than in the
                                        ' branch above because column 0 here is file_id. A
                                        ' row with a null file_name has no key in the new
                                        ' layout and is skipped.
                                        If myr.IsNull(1) Then Continue For
                                        key = myr.Item(1)
                                        If (Not uniqueKeyList.Contains(key)) Then
                                            uniqueKeyList.Add(key)
                                            newRow.Item(DTMedia.cIndex.file_name) = myr.Item(1)
                                            newRow.Item(DTMedia.cIndex.file_path) = myr.Item(2)
                                            newRow.Item(DTMedia.cIndex.media_size) = myr.Item(6)
                                            newRow.Item(DTMedia.cIndex.preview_path) = myr.Item(10)
                                            newRow.Item(DTMedia.cIndex.media_hr_size) = myr.Item(12)
                                            newDTI.Table.Rows.Add(newRow)
                                        End If
                                    Next
                                    ' On a write failure the pending rows are discarded in memory
                                    ' and the result becomes False, with tbl_images already
                                    ' recreated.
                                    If Not newDTI.ApplyChangesToDB(strErr) Then
                                        CodeProject.Dialog.MsgBox.Show(Main, "database error! " + strErr, "")
                                        newDTI.Table.RejectChanges()
                                        RetOK = False
                                    End If
                                End If
                            End If
                        End If
                        'what if bttnid's missing again?
                        Try
                            ' add tbl_button_configs if missing. i.e. previous program did not init it.
                            Dim isBttnCfgsExist As Boolean = False
                            ' An exception in this block is caught just below. It sets the result
                            ' to False, but the later steps still run. Failures outside the inner
                            ' Try blocks instead skip to the outer catch.
                            Dim schemaTable As DataTable
                            ' GetSchema with TABLES lists the file's tables, and the loop stops at
                            ' the first row whose TABLE_NAME matches.
                            schemaTable = conDB.GetSchema("TABLES")
                            For Each schemaRow As DataRow In schemaTable.Rows
                                Dim tblName As String = schemaRow("TABLE_NAME")

                                If tblName = "tbl_button_configs" Then
                                    isBttnCfgsExist = True
                                    Exit For
                                End If
                            Next

                            If Not isBttnCfgsExist Then
                                Dim sqlTblCreate As String = "CREATE TABLE tbl_button_configs ( config_name varchar(64), description varchar(1024), config_data text, PRIMARY KEY (config_name))"
                                cmdDB.CommandText = sqlTblCreate
                                cmdDB.ExecuteNonQuery()
                            End If
                        Catch ex3 As Exception
                            'same error
                            RetOK = False
                        End Try

                        tblSchema = conDB.GetTableSchema("tbl_playlist_info")
                        ' CreateQSDB gives tbl_playlist_info five columns. A four-column table
                        ' gets preview_id appended, and any other count is left alone.
                        If tblSchema.ColumnCount = 4 Then 'previous version missing a field 
                            cmdDB.CommandText = "ALTER TABLE tbl_playlist_info ADD preview_id varchar(32)"
                            cmdDB.ExecuteNonQuery()
                        End If

                        ' These ALTER statements, for tbl_media and then tbl_images, run on every
                        ' upgrade through this branch and set the text widths to match CreateQSDB.
                        ' A failure here goes to the outer catch and skips the tbl_schedules step.
                        cmdDB.CommandText = "ALTER TABLE tbl_media ALTER COLUMN file_name varchar(256)"
                        cmdDB.ExecuteNonQuery()
                        cmdDB.CommandText = "ALTER TABLE tbl_media ALTER COLUMN file_path varchar(512)"
                        cmdDB.ExecuteNonQuery()
                        cmdDB.CommandText = "ALTER TABLE tbl_media ALTER COLUMN media_server varchar(512)"
                        cmdDB.ExecuteNonQuery()
                        cmdDB.CommandText = "ALTER TABLE tbl_media ALTER COLUMN preview_path varchar(512)"
                        cmdDB.ExecuteNonQuery()

                        'tbl_images
                        cmdDB.CommandText = "ALTER TABLE tbl_images ALTER COLUMN file_name varchar(256)"
                        cmdDB.ExecuteNonQuery()
                        cmdDB.CommandText = "ALTER TABLE tbl_images ALTER COLUMN file_path varchar(512)"
                        cmdDB.ExecuteNonQuery()
                        cmdDB.CommandText = "ALTER TABLE tbl_images ALTER COLUMN media_server varchar(512)"
                        cmdDB.ExecuteNonQuery()
                        cmdDB.CommandText = "ALTER TABLE tbl_images ALTER COLUMN preview_path varchar(512)"
                        cmdDB.ExecuteNonQuery()

                        Try
                            ' add tbl_schedules if missing. i.e. previous program did not init it.
                            Dim isTblExist As Boolean = False
                            ' This is the same existence check as for tbl_button_configs, with the
                            ' same catch behaviour.
                            Dim schemaTable As DataTable
                            schemaTable = conDB.GetSchema("TABLES")
                            For Each schemaRow As DataRow In schemaTable.Rows
                                Dim tblName As String = schemaRow("TABLE_NAME")

                                If tblName = "tbl_schedules" Then
                                    isTblExist = True
                                    Exit For
                                End If
                            Next

                            If Not isTblExist Then
                                Dim sqlTblCreate As String = "CREATE TABLE tbl_schedules (schedule_name varchar(64) NOT NULL,description varchar(1024),schedule_data text,PRIMARY KEY(schedule_name))"
                                cmdDB.CommandText = sqlTblCreate
                                cmdDB.ExecuteNonQuery()
                            End If
                        Catch ex3 As Exception
                            'same error
                            RetOK = False
                        End Try

                    End If
' Both GoTo jumps land here, still inside the Try, so the connection is still closed and RetOK is
' returned.
CloseAndReturn:
                Catch ex As Exception
                    ' Any exception not caught by an inner Try, including one from the DROP or
                    ' CREATE of tbl_images, ends all remaining steps and makes the result False.
                    RetOK = False
                End Try
                conDB.Close()
            End Using
        End Using
        Return RetOK
    End Function

End Class

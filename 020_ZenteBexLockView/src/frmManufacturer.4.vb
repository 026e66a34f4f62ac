' Runs the Locks table side of the manufacturer form. It builds filter or sort queries from the
' combo boxes and hands them to LoadGrdManuf for the grid. It also opens the latch configuration
' form, copies lock rows from one Access database into another, and creates a new manufacturing
' database from a template file. Each click handler catches its own exceptions and shows them
' through ModalMsgError, so QuoteColumnName and SortOrderOf stop a query by throwing. Connections
' are made through CreateConnectSave with a DsnType for their role, and a new database's
' connection is kept in the form-level _dbManuf.
Imports System.IO
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library
Imports DorteTia.VBPowerPack
Imports ZenteBex.LockView.Helpers


Partial Friend Class frmManufacturer
    Inherits DorteTia.VB6Library.VB6Form

   ''' <summary>
   ''' Tab control whose tabs 1 and 2 cmdNewDatabase_Click enables once a new manufacturing database
   ''' is connected.
   ''' </summary>
   Public WithEvents SSTab1 As DorteTia.VB6Library.VB6SSTab
   Public WithEvents txtManufPath As DorteTia.VB6Library.VB6TextBox
   ''' <summary>
   ''' Compared with SetupDatabase to decide whether the extra tabs may be enabled.
   ''' </summary>
   Public WithEvents txtPresetPath As DorteTia.VB6Library.VB6TextBox

   Private Sub cmdGO_Click() Handles cmdGo.Click
      Try
         ' Declare variables
         '  Setup the query
         Dim query As String = ""
         Dim fieldName As String = ""
         ' Maps the grid's display labels back to real column names; any other text, such as
         ' "Company", is used as a column name directly.
         Select Case Combo2.Text
            Case "MAC Addr" : fieldName = "REG_Reset"
            Case "Setup Code" : fieldName = "ALL_Reset"
            Case "MK Super" : fieldName = "MasterKey_Supervisor"
            Case "Config ID" : fieldName = "PresetID"
            Case "Config Db" : fieldName = "PresetDbPath"
            Case "Ship Date" : fieldName = "CompanyShipDate"
            Case "FW Date" : fieldName = "FirmwareDate"
            Case Else : fieldName = Combo2.Text
         End Select
         ' This runs before the Filter/Sort branch, so an empty field name or one containing a
         ' bracket aborts both modes with an ArgumentException.
         Dim columnName As String = QuoteColumnName(fieldName)
         ' An empty value becomes "%", which takes the LIKE branch below and matches every row.
         If Combo4.Text = "" Then Combo4.Text = "%"
         If Combo1.Text = "Filter By" Then
            ' A value holding % is matched with LIKE. PresetID is compared as a number. Anything
            ' else is compared as quoted text, with each ' doubled, so O'Brien becomes 'O''Brien'.
            If InStr(1, Combo4.Text, "%") > 0 Then
               query = "SELECT SerialNumber, PassCode, REG_Reset as [MAC Addr]," & _
                  "ALL_Reset as [Setup Code], MasterKey, MasterKey_Supervisor as [MK Super], " & _
                  "Company,CDATE(CompanyShipDate) as [Ship Date], " & _
                  "CDATE(ManufactureDate) as [Manuf Date], " & _
                  "CDATE(FirmwareDate) as [FW Date],PresetID as [Config ID], " & _
                  "PresetDbPath as [Config DB], " & _
                  "FirmwareState as [FW Version] FROM Locks  WHERE " & columnName & " LIKE '" & Replace(Combo4.Text, "'", "''") & "'"
            ElseIf fieldName = "PresetID" Then
               ' Val reads leading digits only: "12abc" gives 12 and "abc" gives 0.
               query = "SELECT SerialNumber, PassCode, REG_Reset as [MAC Addr]," & _
                  "ALL_Reset as [Setup Code], MasterKey, MasterKey_Supervisor as [MK Super], " & _
                  "Company,CDATE(CompanyShipDate) as [Ship Date], " & _
                  "CDATE(ManufactureDate) as [Manuf Date], " & _
                  "CDATE(FirmwareDate) as [FW Date],PresetID as [Config ID], " & _
                  "PresetDbPath as [Config DB], " & _
                  "FirmwareState as [FW Version] FROM Locks  WHERE " & columnName & " = " & Val(Combo4.Text)
            Else
               query = "SELECT SerialNumber, PassCode, REG_Reset as [MAC Addr]," & _
                  "ALL_Reset as [Setup Code], MasterKey, MasterKey_Supervisor as [MK Super], " & _
                  "Company,CDATE(CompanyShipDate) as [Ship Date], " & _
                  "CDATE(ManufactureDate) as [Manuf Date], " & _
                  "CDATE(FirmwareDate) as [FW Date],PresetID as [Config ID], " & _
                  "PresetDbPath as [Config DB], " & _
                  "FirmwareState as [FW Version] FROM Locks  WHERE " & columnName & " = '" & Replace(Combo4.Text, "'", "''") & "'"
            End If

            ' Disaplay this on the screen/grid
            Call LoadGrdManuf(query)

         ElseIf Combo1.Text = "Sort By" Then
            ' Validated before any branch, so a bad direction fails even when a date column is
            ' chosen.
            Dim sortOrder As String = SortOrderOf(Combo3.Text)
            ' Date sorts use column ordinals in the select list (8 Ship Date, 9 Manuf Date, 10 FW
            ' Date), so rows are ordered by the CDATE-converted value rather than the stored
            ' column.
            If Combo2.Text = "Ship Date" Then
               query = "SELECT SerialNumber, PassCode, REG_Reset as [MAC Addr]," & _
                  "ALL_Reset as [Setup Code], MasterKey, MasterKey_Supervisor as [MK Super], " & _
                  "Company,CDATE(CompanyShipDate) as [Ship Date], " & _
                  "CDATE(ManufactureDate) as [Manuf Date], " & _
                  "CDATE(FirmwareDate) as [FW Date],PresetID as [Config ID], " & _
                  "PresetDbPath as [Config DB], " & _
                  "FirmwareState as [FW Version] FROM Locks  ORDER BY 8 " & sortOrder
            ElseIf Combo2.Text = "ManufactureDate" Then
               query = "SELECT SerialNumber, PassCode, REG_Reset as [MAC Addr]," & _
                  "ALL_Reset as [Setup Code], MasterKey, MasterKey_Supervisor as [MK Super], " & _
                  "Company,CDATE(CompanyShipDate) as [Ship Date], " & _
                  "CDATE(ManufactureDate) as [Manuf Date], " & _
                  "CDATE(FirmwareDate) as [FW Date],PresetID as [Config ID], " & _
                  "PresetDbPath as [Config DB], " & _
                  "FirmwareState as [FW Version] FROM Locks  ORDER BY 9 " & sortOrder
            ElseIf Combo2.Text = "FW Date" Then
               query = "SELECT SerialNumber, PassCode, REG_Reset as [MAC Addr]," & _
                  "ALL_Reset as [Setup Code], MasterKey, MasterKey_Supervisor as [MK Super], " & _
                  "Company,CDATE(CompanyShipDate) as [Ship Date], " & _
                  "CDATE(ManufactureDate) as [Manuf Date], " & _
                  "CDATE(FirmwareDate) as [FW Date],PresetID as [Config ID], " & _
                  "PresetDbPath as [Config DB], " & _
                  "FirmwareState as [FW Version] FROM Locks  ORDER BY 10 " & sortOrder
            Else
               ' Any other field is ordered by its bracketed column name. If Combo1 is neither
               ' "Filter By" nor "Sort By", no query is run.
               query = "SELECT SerialNumber, PassCode, REG_Reset as [MAC Addr]," & _
                  "ALL_Reset as [Setup Code], MasterKey, MasterKey_Supervisor as [MK Super], " & _
                  "Company,CDATE(CompanyShipDate) as [Ship Date], " & _
                  "CDATE(ManufactureDate) as [Manuf Date], " & _
                  "CDATE(FirmwareDate) as [FW Date],PresetID as [Config ID], " & _
                  "PresetDbPath as [Config DB], " & _
                  "FirmwareState as [FW Version] FROM Locks  ORDER BY " & _
                  columnName & " " & sortOrder
            End If

            ' Disaplay this on the screen/grid
            Call LoadGrdManuf(query)
         End If
      Catch ex As Exception
         ModalMsgError(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Wraps a column name in brackets so names with spaces work. Names containing [ or ] are
   ''' refused because they could close the bracket early.
   ''' </summary>
   Private Shared Function QuoteColumnName(name As String) As String
      If String.IsNullOrEmpty(name) OrElse name.IndexOfAny(New Char() {"["c, "]"c}) >= 0 Then
         Throw New ArgumentException("Invalid field name: " & name)
      End If
      Return "[" & name & "]"
   End Function

   ''' <summary>
   ''' Accepts only empty, ASC or DESC in any case, after trimming. It returns the trimmed text as
   ''' typed, so " desc " gives "desc", and empty leaves ORDER BY with no direction keyword.
   ''' </summary>
   Private Shared Function SortOrderOf(direction As String) As String
      Dim d As String = Trim(direction)
      If d = "" OrElse String.Equals(d, "ASC", StringComparison.OrdinalIgnoreCase) OrElse
         String.Equals(d, "DESC", StringComparison.OrdinalIgnoreCase) Then
         Return d
      End If
      Throw New ArgumentException("Invalid sort order: " & direction)
   End Function

   Private Sub cmdLatchConfig_Click() Handles cmdLatchConfig.Click
      ' The Tag tells frmLatch32Config which mode it was opened in: "+" while the preset button
      ' reads "Save As...", otherwise "-".
      If cmdSaveOrEditPreset.Caption = "Save As..." Then
         frmLatch32Config.Tag = "+"
      Else
         frmLatch32Config.Tag = "-"
      End If
      ' Style 1 is the VB6 modal style, so the voltage frame is refreshed only after the config
      ' form closes.
      frmLatch32Config.Show(1, Nothing)
      ConfigMyVoltageOptionsFrame()
   End Sub

   Private Sub cmdMerge_Click() Handles cmdMerge.Click
      Dim db1 As ADOConnection = New ADOConnection()
      Dim db2 As ADOConnection = New ADOConnection()
      Try
         ' The counter is Integer, so it can count every row of a large source.
         Dim pass As Integer = 0
         dlgDatabase.Filter = "Microsoft Access Database (*.mdb)|*.mdb"
         dlgDatabase.FileName = "*.mdb"
         dlgDatabase.DialogTitle = "Please select the source database:"
         dlgDatabase.ShowOpen()
         ' The source is opened first, and the destination is asked for only if the source's Locks
         ' table has rows.
         If Not CreateConnectSave(DsnType.Merge1, dlgDatabase.FileName, db1) Then
            Throw New Exception("Failed to generate Merge Db #1")
         End If
         Using rds As ADORecordset = db1.ExecuteQuery("SELECT * FROM Locks")
            If Not rds.EOF Then
               ' Get the destination database
               dlgDatabase.DialogTitle = "Now select the destination database:"
               dlgDatabase.ShowOpen()
               If Not CreateConnectSave(DsnType.Merge2, dlgDatabase.FileName, db2) Then
                  Throw New Exception("Failed to generate Merge Db #2")
               End If
               ' Repaints the form before the row loop, which may run a long time.
               Me.Refresh()
               Do While Not rds.EOF()
                  Dim sVar As String = ""
                  Dim sValues As String = ""
                  ' Builds one INSERT per source row from these 14 columns. The helper appends
                  ' each name to sVar and each value to sValues.
                  SqlDb.AddColValForInsertUpdate("SerialNumber", rds.Fields("SerialNumber").Value, True, sVar, sValues)
                  SqlDb.AddColValForInsertUpdate("LockType", rds.Fields("LockType").Value, True, sVar, sValues)
                  SqlDb.AddColValForInsertUpdate("PassCode", rds.Fields("PassCode").Value, True, sVar, sValues)
                  SqlDb.AddColValForInsertUpdate("REG_Reset", rds.Fields("REG_Reset").Value, True, sVar, sValues)
                  SqlDb.AddColValForInsertUpdate("ALL_Reset", rds.Fields("ALL_Reset").Value, True, sVar, sValues)
                  SqlDb.AddColValForInsertUpdate("MasterKey", rds.Fields("MasterKey").Value, True, sVar, sValues)
                  SqlDb.AddColValForInsertUpdate("ManufactureDate", rds.Fields("ManufactureDate").Value, True, sVar, sValues)
                  SqlDb.AddColValForInsertUpdate("FirmwareDate", rds.Fields("FirmwareDate").Value, True, sVar, sValues)
                  SqlDb.AddColValForInsertUpdate("FirmwareState", rds.Fields("FirmwareState").Value, True, sVar, sValues)
                  SqlDb.AddColValForInsertUpdate("Company", rds.Fields("Company").Value, True, sVar, sValues)
                  SqlDb.AddColValForInsertUpdate("CompanyShipDate", rds.Fields("CompanyShipDate").Value, True, sVar, sValues)
                  SqlDb.AddColValForInsertUpdate("PresetID", rds.Fields("PresetID").Value, True, sVar, sValues)
                  SqlDb.AddColValForInsertUpdate("PresetDbPath", rds.Fields("PresetDbPath").Value, True, sVar, sValues)
                  SqlDb.AddColValForInsertUpdate("MasterKey_Supervisor", rds.Fields("MasterKey_Supervisor").Value, True, sVar, sValues)
                  Dim inSql As String = $"INSERT INTO Locks ({sVar}) VALUES({sValues})"
                  db2.ExecuteSqlNonQuery(inSql)
                  rds.MoveNext()
                  pass += 1
                  ' Progress is rows done over the recordset's count. For 25 of 200 rows, 12.5
                  ' rounds to 12 under CShort's round-half-to-even.
                  Me.Caption = $"Merging Databases - ({CShort(pass / rds.RecordCount * 100)}%)"
               Loop
            End If
         End Using
         ' Also shown when the source table was empty and nothing was copied.
         ModalMsgInfo("Databases merged successfully!")
      Catch ex As Exception
         ModalMsgError(ex)
      Finally
         ' Closing runs on both paths and closes only what was opened: db2 is never opened when the
         ' source was empty.
         If db1.State = 1 Then db1.Close()
         ' State 1 is ADO's open state.
         If db2.State = 1 Then db2.Close()
      End Try
   End Sub

   Private Sub cmdNewDatabase_Click() Handles cmdNewDatabase.Click
      Try
         ' A Nothing result means the user cancelled the save dialog.
         Dim newDb As String = PriralixDialogSave("Manufacturing_List.mdb", GetDataPath(),
                                             "Microsoft Access Database (*.mdb)|*.mdb", "mdb")
         If newDb Is Nothing Then Exit Sub
         ' Seeds the new file from the batch.tpl template in the application folder. File.Copy
         ' throws if the target exists, and that error goes to ModalMsgError.
         File.Copy(GetAppPath() & "\batch.tpl", newDb)
         ' The form's path and remembered path are updated only when the connection succeeds.
         If CreateConnectSave(DsnType.Mfr, newDb, _dbManuf) Then
            txtManufPath.Text = newDb
            _lastMfDbPath = newDb
            ' Tabs 1 and 2 are enabled only while the preset path differs from SetupDatabase.
            If txtPresetPath.Text <> SetupDatabase Then
               SSTab1.TabEnabled(1) = True
               SSTab1.TabEnabled(2) = True
            End If
         End If
      Catch ex As Exception
         ModalMsgError(ex)
      End Try
   End Sub

End Class

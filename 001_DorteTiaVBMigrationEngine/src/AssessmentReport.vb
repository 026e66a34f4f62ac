' Produces an Excel assessment workbook from a solution's metrics table and warning groups.
' PerformAssessment puts a template on disk, either the embedded default or a copy of a custom
' file, and opens it through Excel interop. It clones the template's "Report" sheet once per
' project when there is more than one project, then once for the whole solution. FillReportSheet
' fills each clone from a DataView that GetFilteredMetrics builds by substituting the item's names
' into an AllMetricsFilters expression.
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Windows.Forms
Imports DorteTia.VBLibrary
Imports DorteTia.VB6Library
Imports DorteTia.VBLibrary.ParseHelpers
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO

Public Class AssessmentReport
  Private ReadOnly VBSolution As VBSolution
  Private ReadOnly MetricsData As DataTable

  Sub New(ByVal VBSolution As VBSolution, ByVal MetricsData As DataTable)
    Me.VBSolution = VBSolution
    Me.MetricsData = MetricsData
  End Sub

  ''' <summary>
  ''' Any existing target file is deleted first. File errors are rethrown with the file name, and a
  ''' failure to open the workbook quits Excel and rethrows. Errors while filling only show a
  ''' message box, after which Finally still saves, so a partly filled workbook is kept.
  ''' </summary>
  Sub PerformAssessment(ByVal fileName As String, ByVal templateFile As String)
    Try
      If File.Exists(fileName) Then
        My.Computer.FileSystem.DeleteFile(fileName, UIOption.OnlyErrorDialogs, RecycleOption.DeletePermanently)
      End If
      If String.IsNullOrEmpty(templateFile) Then
        ExtractDefaultAssessmentTemplateToPath(fileName)
      Else
        If Not IO.File.Exists(templateFile) Then
          Throw New Exception(templateFile + " custom template file was not found")
        End If
        My.Computer.FileSystem.CopyFile(templateFile, fileName)
      End If
    Catch ex As Exception
      Throw New Exception(String.Format("Error writing {0} to disk: {1}", fileName, ex.Message))
    End Try
    Dim xlApp As New Excel.Application
    ' Keeps Excel from prompting, for example for the confirmation that deleting the template
    ' sheet would otherwise raise.
    xlApp.DisplayAlerts = False
    Dim xlWorkbook As Excel.Workbook = Nothing
    Try
      xlWorkbook = xlApp.Workbooks.Open(fileName)
    Catch
      xlApp.Quit()
      Throw
    End Try
    Try
      Dim templateSheet As Excel.Worksheet = CType(xlWorkbook.Sheets("Report"), Excel.Worksheet)
      If VBSolution.Projects.Count > 1 Then
        Dim i As Integer = 1
        For Each prj As VBProject In VBSolution.Projects
          Dim metricsData_item As DataView = GetFilteredMetrics(prj, AllMetricsFilters(2))
          Dim warnings_item As Dictionary(Of String, List(Of VBWarning)) = prj.GetWarningGroups(WarningKind.All)
          ' Each copy is inserted before sheet 1 and becomes sheet 1. The solution sheet is copied
          ' last, so it ends up first, with the project sheets after it in reverse loop order.
          templateSheet.Copy(xlWorkbook.Sheets(1))
          Dim projectSheet As Excel.Worksheet = CType(xlWorkbook.Sheets(1), Excel.Worksheet)
          Dim sheetName As String = "Report - Project " + prj.Name
          ' Excel caps sheet names at 31 characters, so longer names keep their first 29 and gain
          ' the counter. For example, project InventoryManagement gives "Report - Project
          ' InventoryMan1", so truncated names sharing a prefix stay distinct.
          If sheetName.Length > 31 Then
            sheetName = sheetName.Substring(0, 29) + i.ToString()
          End If
          projectSheet.Name = sheetName
          projectSheet.Range("Title").Value = projectSheet.Range("Title").Value & "Project " & prj.Name
          i += 1
          FillReportSheet(projectSheet, metricsData_item, warnings_item)
        Next
      End If
      ' Filter 0 selects the solution row; filter 2 above selects a project row by its item name.
      Dim solutionMetrics As DataView = GetFilteredMetrics(VBSolution, AllMetricsFilters(0))
      Dim warnings As Dictionary(Of String, List(Of VBWarning)) = VBSolution.GetWarningGroups(WarningKind.All)
      templateSheet.Copy(xlWorkbook.Sheets(1))
      Dim reportSheet As Excel.Worksheet = CType(xlWorkbook.Sheets(1), Excel.Worksheet)
      reportSheet.Name = "Report - Entire Solution"
      reportSheet.Range("Title").Value = reportSheet.Range("Title").Value & "Entire Solution"
      FillReportSheet(reportSheet, solutionMetrics, warnings)
      templateSheet.Delete()
    Catch ex As Exception
      MessageBox.Show(String.Format("Error generating the assessment report. The exception was: {0}", ex.Message), _
        "Assessment Report", MessageBoxButtons.OK, MessageBoxIcon.Error)
    Finally
      xlWorkbook.Save()
      xlWorkbook.Close()
      xlApp.Quit()
    End Try
  End Sub

  Private Sub ExtractDefaultAssessmentTemplateToPath(ByVal destPath As String)
    Dim buf() As Byte
    ' Copies the template embedded as a manifest resource to destPath, overwriting any file there
    ' because append is False.
    Using strm As System.IO.Stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("DorteTia.VBMigrationEngine.AssessmentReportTemplate.xls")
      ReDim buf(CInt(strm.Length - 1))
      strm.Read(buf, 0, CInt(strm.Length))
      My.Computer.FileSystem.WriteAllBytes(destPath, buf, False)
    End Using
  End Sub

  ''' <summary>
  ''' Reads five totals from the view's first row, so the view must hold at least one row. It then
  ''' writes one row per warning group from the FirstWarning range down, with the code in column 1
  ''' and the occurrence count in column 3.
  ''' </summary>
  Private Sub FillReportSheet(ByVal reportSheet As Excel.Worksheet, ByVal metrics As DataView, ByVal warnings As Dictionary(Of String, List(Of VBWarning)))
    reportSheet.Range("TotalLines").Value = CInt(metrics.Item(0)("Total Lines"))
    reportSheet.Range("LinesOfCode").Value = CInt(metrics.Item(0)("Code Lines"))
    reportSheet.Range("CyclomaticIndex").Value = CInt(metrics.Item(0)("Cyclomatic Index"))
    reportSheet.Range("SupportedControls").Value = CInt(metrics.Item(0)("Controls"))
    reportSheet.Range("UnsupportedControls").Value = CInt(metrics.Item(0)("Unsupported Controls"))
    Dim firstWarningRange As Excel.Range = reportSheet.Range("FirstWarning")
    If warnings.Count = 0 Then
      firstWarningRange.ClearContents()
    Else
      Dim isFirst As Boolean = True
      For Each warningName As String In warnings.Keys
        Dim warningsList As List(Of VBWarning) = warnings(warningName)
        ' After the first group, a row is inserted below, the current row is copied into it to
        ' carry its formatting, and writing moves down to that row.
        If Not isFirst Then
          firstWarningRange.Offset(1, 0).EntireRow.Insert()
          firstWarningRange.Copy(firstWarningRange.Offset(1, 0))
          firstWarningRange = firstWarningRange.Offset(1, 0).EntireRow
        End If
        ' Writes the key with an "&H" prefix after dropping one leading zero: "0800A" becomes
        ' "&H800A", and "A00" becomes "&HA00".
        CType(firstWarningRange.Cells(1, 1), Excel.Range).Value = "&H" + IIF(Of String)(warningName.StartsWith(0), warningName.Substring(1), warningName)
        CType(firstWarningRange.Cells(1, 3), Excel.Range).Value = warningsList.Count
        isFirst = False
      Next
    End If
    ' Removes the row just below the last one written, or below the cleared row when there are no
    ' warnings.
    firstWarningRange.Offset(1, 0).EntireRow.Delete()
  End Sub

  ''' <summary>
  ''' GetFilteredMetrics replaces or removes the &lt;ItemName&gt;, &lt;ProjectPath&gt; and
  ''' &lt;ItemPath&gt; placeholders. PerformAssessment picks entries by index, so reordering this
  ''' array changes what the report shows.
  ''' </summary>
  Private AllMetricsFilters As MetricsFilter() = {New MetricsFilter("Solution", "[Type] = 'Solution'", "S", False), _
    New MetricsFilter("Projects", "[Type] = 'Project'", "S"), _
    New MetricsFilter("Project", "[Type] = 'Project' AND [Item Name] = '<ItemName>'", "P", False), _
    New MetricsFilter("All Project Items", "([Type] = 'Property Page' OR [Type] = 'Form' OR [Type] = 'Class' OR [Type] = 'Module' Or [Type] = 'User Control') AND [Parent] = '<ProjectPath>'", "PS"), _
    New MetricsFilter("Forms", "[Type] = 'Form' AND [Parent] = '<ProjectPath>'", "PS"), _
    New MetricsFilter("Classes", "[Type] = 'Class' AND [Parent] = '<ProjectPath>'", "PS"), _
    New MetricsFilter("Modules", "[Type] = 'Module' AND [Parent] = '<ProjectPath>'", "PS"), _
    New MetricsFilter("User Controls", "[Type] = 'User Control' AND [Parent] = '<ProjectPath>'", "PS"), _
    New MetricsFilter("Project Item", "[Item Name] = '<ItemName>' AND [Parent] = '<ProjectPath>'", "I", False), _
    New MetricsFilter("All Members", "([Type] = 'Property' OR [Type] = 'Method') AND [Parent] = '<ItemPath>'", "SI"), _
    New MetricsFilter("Public Members", "([Type] = 'Property' OR [Type] = 'Method') AND [Scope] = 'Public' AND [Parent] = '<ItemPath>'", "SI"), _
    New MetricsFilter("Private Members", "([Type] = 'Property' OR [Type] = 'Method') AND [Scope] = 'Private' AND [Parent] = '<ItemPath>'", "SI"), _
    New MetricsFilter("Properties", "[Type] = 'Property' AND [Parent] = '<ItemPath>'", "SI"), _
    New MetricsFilter("Methods", "[Type] = 'Method' AND [Parent] = '<ItemPath>'", "SI"), _
    New MetricsFilter("All Members", "([Type] = 'Property' OR [Type] = 'Method') AND [Parent] LIKE '<ItemPath>\%'", "P"), _
    New MetricsFilter("Public Members", "([Type] = 'Property' OR [Type] = 'Method') AND [Scope] = 'Public' AND [Parent] LIKE '<ItemPath>\%'", "P"), _
    New MetricsFilter("Private Members", "([Type] = 'Property' OR [Type] = 'Method') AND [Scope] = 'Private' AND [Parent] LIKE '<ItemPath>\%'", "P"), _
    New MetricsFilter("Properties", "[Type] = 'Property' AND [Parent] LIKE '<ItemPath>\%'", "P"), _
    New MetricsFilter("Methods", "[Type] = 'Method' AND [Parent] LIKE '<ItemPath>\%'", "P")}


  ''' <summary>
  ''' A solution supplies only its name. A project also uses "Solution\Project" as both project and
  ''' item path, and a project item uses "Solution\Project\Item" as its item path. Values get their
  ''' single quotes doubled, as DataView filter syntax requires. An equality clause whose value is
  ''' empty is dropped, and a dangling leading or trailing AND is cut.
  ''' </summary>
  Private Function GetFilteredMetrics(ByVal item As Object, ByVal mFilter As MetricsFilter) As DataView
    Dim filter As String = mFilter.Filter
    Dim itemName As String = ""
    Dim projectPath As String = ""
    Dim itemPath As String = ""
    If TypeOf item Is VBSolution Then
      itemName = VBSolution.Name
    ElseIf TypeOf item Is VBProject Then
      Dim prj As VBProject = CType(item, VBProject)
      itemName = prj.Name
      projectPath = CombinePath(VBSolution.Name, prj.Name)
      itemPath = projectPath
    ElseIf TypeOf item Is VBProjectItem Then
      Dim pi As VBProjectItem = CType(item, VBProjectItem)
      itemName = pi.Name
      projectPath = VBSolution.Name + "\" + pi.Project.Name
      itemPath = VBSolution.Name + "\" + pi.Project.Name + "\" + pi.Name
    End If
    If itemName.Length > 0 Then
      filter = filter.Replace("<ItemName>", itemName.Replace("'", "''"))
    Else
      filter = filter.Replace("[Item Name] = '<ItemName>'", "")
    End If
    If projectPath.Length > 0 Then
      filter = filter.Replace("<ProjectPath>", projectPath.Replace("'", "''"))
    Else
      filter = filter.Replace("[Parent] = '<ProjectPath>'", "")
    End If
    If itemPath.Length > 0 Then
      filter = filter.Replace("<ItemPath>", itemPath.Replace("'", "''"))
    Else
      filter = filter.Replace("[Parent] = '<ItemPath>'", "")
    End If
    ' For example, "All Project Items" applied to a solution drops its [Parent] clause and ends in
    ' AND, which is cut, leaving only the type test. The Project filter for project Billing in
    ' solution Sales becomes "[Type] = 'Project' AND [Item Name] = 'Billing'".
    filter = filter.Trim
    If filter.StartsWith("AND") Then
      filter = filter.Substring(3)
    End If
    If filter.EndsWith("AND") Then
      filter = filter.Substring(0, filter.Length - 3)
    End If
    Dim Results As New DataView(MetricsData, filter, "", DataViewRowState.CurrentRows)
    Return Results
  End Function

End Class

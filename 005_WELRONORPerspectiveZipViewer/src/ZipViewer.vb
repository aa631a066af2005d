' Lists the entries of a zip archive in an Xceed grid and lets the user open entries whose
' extension is in a configured list. LoadZip reads entry headers with a forward-only
' ZipInputStream, fills a typed dataset table and binds it to the grid, hooking double-click on
' the row template's cells. A double-click or the View menu item opens the archive again, extracts
' the one matching entry under the temp folder, checks the result lies inside that folder, then
' raises ViewFile. PictureRow and PictureCell draw a per-extension icon, cached in the shared
' Icons list.
Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports Xceed.Grid
Imports ICSharpCode.SharpZipLib.Zip
Imports WELRONOR.Perspective.Common

Public Class ZipViewer

   ''' <summary>
   ''' Raised with the full path of an extracted entry, only when that file exists inside the temp
   ''' folder.
   ''' </summary>
   Public Event ViewFile(ByVal fileName As String)

   ' Protected Icons ImageList
   Protected Shared Icons As ImageList = Nothing

   ' Class level objects
   Dim m_objViewableFiles As Dictionary(Of String, Object) ' Dictionary of filetypes which are viewable
   ''' <summary>
   ''' Opened by LoadZip and again by every ExtractEntry call, so changing it after loading makes
   ''' later extractions read a different archive than the one listed.
   ''' </summary>
   Dim mZipFileName As String = ""
   ''' <summary>
   ''' Root for extracted entries and the boundary IsInsideTempFolder enforces.
   ''' </summary>
   Dim mZipTempPathname As String = ""

   ' Constructor
   Public Sub New()
      Xceed.Grid.Licenser.LicenseKey = "YOUR-XCEED-GRID-LICENSE-KEY"

      ' This call is required by the Windows Form Designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.

      ' instanciate the dictionary
      m_objViewableFiles = New Dictionary(Of String, Object)()

   End Sub

   ''' <summary>
   ''' Replaces the whole set; keys are lowercased but keep any leading dot, while IsFileViewable
   ''' strips the dot before lookup, so "pdf" matches and ".pdf" never does. Duplicates are ignored,
   ''' and a Nothing element throws at ToLower.
   ''' </summary>
   Public WriteOnly Property ViewableFileList() As String()
      Set(ByVal value As String())
         Dim strFileType As String

         m_objViewableFiles = New Dictionary(Of String, Object)()
         ' Populate the Viewable Dictionary with the viewable File types
         For Each strFileType In value
            If Not m_objViewableFiles.ContainsKey(strFileType.ToLower()) Then
               m_objViewableFiles.Add(strFileType.ToLower(), Nothing)
            End If
         Next
      End Set
   End Property

   Public Property ZipFileName() As String
      Get
         Return mZipFileName
      End Get
      Set(ByVal value As String)
         mZipFileName = value
      End Set
   End Property

   Public Property ZipTempPathname() As String
      Get
         Return mZipTempPathname
      End Get
      Set(ByVal value As String)
         mZipTempPathname = value
      End Set
   End Property

   ''' <summary>
   ''' Arguments only override the stored values when non-empty, so a call with no arguments reloads
   ''' the previous archive. The empty Catch swallows every failure, leaving the grid as it was.
   ''' </summary>
   Public Sub LoadZip(Optional ByVal filename As String = "", Optional ByVal tempPath As String = "")

      Dim ZipInfo As ZipInputStream = Nothing
      Try

         If Not String.IsNullOrEmpty(tempPath) Then
            mZipTempPathname = tempPath
         End If
         If String.IsNullOrEmpty(mZipTempPathname) Then
            ' This default, and the HouseKeepFolder call, apply only when no temp path was given
            ' now or earlier.
            mZipTempPathname = Path.Combine(Path.GetTempPath(), "QUAVOVEX Perspective\ZipViewer")
            clsQUAVOVEXPerspectiveCommon.HouseKeepFolder(mZipTempPathname)
         End If

         ' Ensure the filename is set
         If Not String.IsNullOrEmpty(filename) Then
            mZipFileName = filename
         End If

         ' Create a stream to read the file names
         ZipInfo = New ZipInputStream(System.IO.File.OpenRead(mZipFileName))
         Dim ZipEntry As ZipEntry = ZipInfo.GetNextEntry()

         Dim ds As New WELRONOR.Perspective.ZipViewer.dsZipFile
         ' Shared by all instances and created once; PictureCell fills it lazily, keyed by
         ' extension.
         If Icons Is Nothing Then
            Icons = New ImageList()
            Icons.ColorDepth = ColorDepth.Depth32Bit
            Icons.ImageSize = New Size(16, 16)
         End If

         ' Add the ZipFile Items to the grid
         ZipControl.BeginInit()
         ' set the Height and Width to that of the dataRowTemplate1 Row
         Dim dr As New ZipViewer.PictureRow
         ZipControl.DataRowTemplate = dr

         ' Copies the designer row's appearance onto the PictureRow; the application column is
         ' made as wide as the row is high so its icon cell is square.
         With dataRowTemplate1
            dr.Height = .Height
            colApplication.Width = .Height
            dr.Font = .Font
            dr.AccessibleDefaultActionDescription = .AccessibleDefaultActionDescription
            dr.AccessibleDescription = .AccessibleDescription
            dr.AllowDrop = False
            dr.AutoHeightMode = Xceed.Grid.AutoHeightMode.None
            dr.ForeColor = .ForeColor()
            dr.HorizontalAlignment = .HorizontalAlignment()
            dr.VerticalAlignment = .VerticalAlignment
         End With

         Dim cell As Xceed.Grid.DataCell
         ' Handlers go on the template's cells between BeginInit and EndInit.
         For Each cell In ZipControl.DataRowTemplate.Cells
            AddHandler cell.DoubleClick, AddressOf Me.cell_DblClick
         Next

         ZipControl.EndInit()

         Dim strPathname As String
         Dim strFilename As String
         Dim strExt As String
         Dim strRatio As String
         While ZipEntry IsNot Nothing
            If Not (ZipEntry.IsDirectory) Then
               ' CleanName normalises separators, so "docs/a.txt" splits into directory "docs" and
               ' file "a.txt"; a top-level entry gets an empty directory.
               strFilename = ZipEntry.CleanName(ZipEntry.Name)
               strExt = Path.GetExtension(strFilename)
               strPathname = Path.GetDirectoryName(strFilename)
               Try
                  ' Example: compressed 250, size 1000 gives ratio 25, shown as "75%". A zero size
                  ' gives NaN, CInt throws, and "0%" is shown.
                  Dim ratio As Integer = CInt((CDbl(ZipEntry.CompressedSize) / CDbl(ZipEntry.Size)) * 100)
                  strRatio = String.Format("{0:0}%", 100 - ratio)
               Catch ex As Exception
                  strRatio = "0%"
               End Try
               ' we don't want to show the docinfo.xml (used only for word documents to zip up big content files) to the user
               If Not strPathname.EndsWith("\docinfo") Then
                  ' cell_DblClick later reads the directory from cell 0 and the file name from
                  ' cell 1. The "#,##" format adds thousands separators and shows a zero size as
                  ' empty text.
                  ds.ZipItems.AddZipItemsRow(strPathname, Path.GetFileName(strFilename), ZipEntry.DateTime.ToString, strExt, String.Format("{0:#,##}", ZipEntry.Size), String.Format("{0:#,##}", ZipEntry.CompressedSize), clsQUAVOVEXPerspectiveCommon.GetFileTypeName(strExt), strRatio)
               End If
            End If
            ' The stream is forward-only, so each entry is visited once.
            ZipEntry = ZipInfo.GetNextEntry()
         End While

         ' Set data source to the Grid
         ZipControl.DataSource = ds.ZipItems

      Catch ex As Exception
      Finally
         ' Closed on every path, so a listing that fails part way does not keep the archive open.
         If ZipInfo IsNot Nothing Then ZipInfo.Close()
      End Try

   End Sub

   ''' <summary>
   ''' Any cell of a row works, because both values are read from the parent row.
   ''' </summary>
   Private Sub cell_DblClick(ByVal sender As Object, ByVal e As System.EventArgs)

      ' Get the selected cell
      Dim c As Xceed.Grid.DataCell = DirectCast(sender, Xceed.Grid.DataCell)

      Dim strPathname As String
      Dim strTempFilename As String
      Dim strFileName As String = CStr(c.ParentRow.Cells(1).Value)
      ' These must be the exact strings LoadZip stored, since ExtractEntry matches them by ordinal
      ' comparison against each entry's directory and file name.
      Dim zipFilePath As String = CStr(c.ParentRow.Cells(0).Value)

      ' Expand the selected zip file
      If (IsFileViewable(strFileName) = False) Then
         Exit Sub
      End If
      ' An extraction error stops the view; otherwise the File.Exists check below decides whether
      ' ViewFile is raised.
      Try
         ExtractEntry(zipFilePath, strFileName)
      Catch ex As Exception
         Exit Sub
      End Try


      ' check to see if the file exists
      strPathname = Path.Combine(mZipTempPathname, zipFilePath)
      strTempFilename = Path.Combine(strPathname, strFileName)
      ' Rebuilds the path exactly as ExtractEntry does; an entry whose path climbs out of the temp
      ' folder was never written, so nothing is raised.
      If IsInsideTempFolder(strTempFilename) AndAlso File.Exists(strTempFilename) Then
         RaiseEvent ViewFile(strTempFilename)
      Else
         Exit Sub
      End If
   End Sub

   ''' <summary>
   ''' Opens a fresh stream because ZipInputStream cannot seek back. It scans every entry and writes
   ''' each match, so if two entries share a path the last one's content remains.
   ''' </summary>
   Private Sub ExtractEntry(ByVal zipFilePath As String, ByVal targetName As String)
      Dim zipInfo As ZipInputStream = New ZipInputStream(File.OpenRead(mZipFileName))
      Try
         Dim entry As ZipEntry = zipInfo.GetNextEntry()
         While entry IsNot Nothing
            If Not entry.IsDirectory Then
               Dim entryName As String = ZipEntry.CleanName(entry.Name)
               If String.Equals(Path.GetDirectoryName(entryName), zipFilePath) AndAlso String.Equals(Path.GetFileName(entryName), targetName) Then
                  ' Example: temp "C:\T", directory "docs", name "a.txt" gives "C:\T\docs\a.txt".
                  Dim strTarget As String = Path.Combine(Path.Combine(mZipTempPathname, zipFilePath), targetName)
                  If IsInsideTempFolder(strTarget) Then
                     ' Creates any missing intermediate folders before File.Create, which would
                     ' otherwise fail.
                     Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(strTarget)))
                     Using output As FileStream = File.Create(strTarget)
                        Dim buffer(4095) As Byte
                        ' After GetNextEntry, Read returns only the current entry's uncompressed
                        ' bytes and 0 at its end, copied in 4 KB chunks.
                        Dim count As Integer = zipInfo.Read(buffer, 0, buffer.Length)
                        While count > 0
                           output.Write(buffer, 0, count)
                           count = zipInfo.Read(buffer, 0, buffer.Length)
                        End While
                     End Using
                  End If
               End If
            End If
            entry = zipInfo.GetNextEntry()
         End While
      Finally
         zipInfo.Close()
      End Try
   End Sub

   ''' <summary>
   ''' Both paths are made absolute, and the base gets exactly one trailing separator, so base
   ''' "C:\T" accepts "C:\T\x" but rejects "C:\T2\x". The comparison ignores case; an empty temp
   ''' path means the current directory; an invalid path returns False.
   ''' </summary>
   Private Function IsInsideTempFolder(ByVal targetPath As String) As Boolean
      Try
         Dim baseFolder As String = mZipTempPathname
         If String.IsNullOrEmpty(baseFolder) Then
            baseFolder = "."
         End If
         Dim basePath As String = Path.GetFullPath(baseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
         Return Path.GetFullPath(targetPath).StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
      Catch ex As Exception
         Return False
      End Try
   End Function

   ''' <summary>
   ''' View is enabled only when the current row is a data row whose file name has a viewable
   ''' extension.
   ''' </summary>
   Private Sub cmsMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmsMenu.Opening
      Dim r As Xceed.Grid.DataRow = TryCast(ZipControl.CurrentRow, Xceed.Grid.DataRow)
      If (r IsNot Nothing) Then
         Dim fileName As String = CStr(r.Cells(1).ParentRow.Cells(1).Value)
         mnuView.Enabled = IsFileViewable(fileName)
      Else
         mnuView.Enabled = False
      End If
   End Sub

   Private Sub mnuView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView.Click
      Dim r As Xceed.Grid.DataRow = TryCast(ZipControl.CurrentRow, Xceed.Grid.DataRow)
      If (r IsNot Nothing) Then
         ' Reuses the double-click path by passing the file-name cell as sender.
         Me.cell_DblClick(r.Cells(1), e)
      End If
   End Sub

   ''' <summary>
   ''' Example: "Report.PDF" becomes "pdf" before lookup. A name without an extension looks up an
   ''' empty key. Null input throws inside the Try and yields False.
   ''' </summary>
   Private Function IsFileViewable(ByVal strFileName As String) As Boolean
      Dim strExt As String
      Try
         strExt = Path.GetExtension(strFileName)
         strExt = strExt.TrimStart(New Char() {"."c})

         If Me.m_objViewableFiles.ContainsKey(strExt.ToLower()) Then
            Return True
         End If
      Catch ex As Exception
         'Eat it
      End Try

      Return False
   End Function

   ''' <summary>
   ''' Follows HKCR\.ext to its file type name, then reads that type's DefaultIcon value of the form
   ''' "path,index" and returns the path without quotes. It returns "" when there is no association,
   ''' no icon entry, or no comma.
   ''' </summary>
   Private Function GetApplication(ByVal FileName As String) As String
      Try
         Dim extension As String = Path.GetExtension(FileName).ToLower()

         Dim hkCR As RegistryKey = Registry.ClassesRoot
         Dim hkFileType As RegistryKey = hkCR.OpenSubKey(extension)

         ' is there an association for this file type?
         If Not hkFileType Is Nothing Then
            Dim fileType As String = CStr(hkFileType.GetValue(""))
            hkFileType.Close()
            hkCR.Close()

            If Not String.IsNullOrEmpty(fileType) Then
               fileType &= "\DefaultIcon"

               Dim hkFileIcon As RegistryKey = hkCR.OpenSubKey(fileType)

               If Not hkFileIcon Is Nothing Then
                  Dim iconLocation As String = CStr(hkFileIcon.GetValue(""))

                  If Not String.IsNullOrEmpty(iconLocation) Then
                     iconLocation = iconLocation.Trim()

                     Dim iconStrings As String() = iconLocation.Split(New Char() {","c})

                     If iconStrings.Length >= 2 Then
                        Return iconStrings(0).Trim(New Char() {""""c})
                     End If
                  End If

                  hkFileIcon.Close()
               End If
            End If

            hkFileType.Close()
         End If
      Catch ex As Exception
         ' eat it
      End Try

      Return ""
   End Function


   ''' <summary>
   ''' The Filename column absorbs the difference so the columns fill the client width, but never
   ''' below its MinWidth. Example: width 500, columns total 600 with Filename at 200 sets Filename
   ''' to 100.
   ''' </summary>
   Private Sub ZipControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZipControl.Resize
      Dim Columns_Width As Integer = 0
      For Each c As Xceed.Grid.DataBoundColumn In Me.ZipControl.Columns
         Columns_Width += c.Width
      Next
      If Columns_Width <> Me.ClientRectangle.Width AndAlso ZipControl.Columns("Filename") IsNot Nothing Then
         ZipControl.Columns("Filename").Width = Math.Max(Me.ClientRectangle.Width - (Columns_Width - ZipControl.Columns("Filename").Width), ZipControl.Columns("Filename").MinWidth)
      End If
      Me.Invalidate(True)
   End Sub

   ''' <summary>
   ''' Treats its value as a file extension and draws that extension's system icon.
   ''' </summary>
   Public Class PictureCell
      Inherits Xceed.Grid.DataCell
      Protected Sub New(ByVal template As PictureCell)
         MyBase.New(template)
      End Sub 'New

      Public Sub New(ByVal parentColumn As Xceed.Grid.Column)
         MyBase.New(parentColumn)
      End Sub 'New

      ''' <summary>
      ''' The grid clones cells through CreateInstance, so the template constructor must be used to
      ''' keep the type.
      ''' </summary>
      Protected Overloads Overrides Function CreateInstance() As Cell
         Return New PictureCell(Me)
      End Function 'CreateInstance

      Protected Overloads Overrides Sub PaintForeground(ByVal e As Xceed.Grid.GridPaintEventArgs)
         ' get the extension
         Dim strExt As String = CStr(Value)
         If (Not String.IsNullOrEmpty(strExt)) Then
            Try
               ' Icons.Images returns Nothing for an unknown key, which triggers the system lookup
               ' below.
               Dim bmp As Bitmap = DirectCast(Icons.Images(strExt), Bitmap)
               If bmp Is Nothing Then
                  ' get the icon from the windows system
                  Dim ico As Icon = DirectCast(clsIconUtils.GetAssociatedIconForFileExtension(strExt, False), Icon)
                  If (ico IsNot Nothing) Then
                     bmp = ico.ToBitmap()
                     Icons.Images.Add(strExt, bmp)
                     ico.Dispose()
                  End If
               End If
               ' Draw the image onto the cell
               e.Graphics.DrawImage(Icons.Images(strExt), e.DisplayRectangle.Left + 2, e.DisplayRectangle.Top + 2)
            Catch ex As Exception
               ' Do nothing if the file is not found or is invalid
            End Try
         Else
            ' An empty extension falls back to ordinary text painting.
            MyBase.PaintForeground(e)
         End If

      End Sub 'PaintForeground
   End Class 'PictureCell

   ''' <summary>
   ''' Row type used as the grid's DataRowTemplate, so every data row is built with its cells.
   ''' </summary>
   Public Class PictureRow
      Inherits Xceed.Grid.DataRow

      Public Sub New()
      End Sub

      Protected Sub New(ByVal template As PictureRow)
         MyBase.New(template)
      End Sub 'New

      Protected Overloads Overrides Function CreateCell(ByVal parentColumn As Xceed.Grid.Column) As Cell

         ' Only the "Application" field gets the icon cell; every other column keeps the standard
         ' cell.
         If (parentColumn.FieldName = "Application") Then
            Return New PictureCell(parentColumn)
         End If
         Return MyBase.CreateCell(parentColumn)
      End Function 'CreateCell

      Protected Overloads Overrides Function CreateInstance() As Xceed.Grid.Row
         Return New PictureRow(Me)
      End Function 'CreateInstance
   End Class

End Class

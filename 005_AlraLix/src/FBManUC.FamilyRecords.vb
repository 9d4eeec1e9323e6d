' Keeps the SQLite catalogue of family files in step with the checkboxes of the folder tree for
' the currently selected tab (selectedTabID). Checking a file does one of two things. It may
' create a Family row, with a thumbnail taken from a cached Images folder, the file's embedded
' preview or a stock icon, plus a TabItems link. Or it only adds the missing link. Unchecking
' removes the link and, once no tab refers to the family, its Family, FamilyTypes and Parameters
' rows. FamTxtFiletoDB loads per-type parameter values from a comma-separated text export,
' reporting progress through BackgroundWorker1. Every query runs on the shared sqlConnection1,
' which must already be open when these methods are called.
Imports System.Data.SQLite
Imports System.IO
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports LogicNP.FolderViewControl
Imports System.Data.OleDb
Imports QlmLicenseLib
Imports System.Drawing.Imaging
Imports System.Security.Cryptography

Partial Public Class FBManUC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reports whether the family held in the node's UserData is linked to the selected tab; any
    ''' matching TabItems row gives True. UserData must hold a cl_sysFamily, or the implicit cast
    ''' fails.
    ''' </summary>
    Private Function doesSysFamExistinTab(n As FOVTreeNode) As Boolean
        Dim sqlstr As String
        Dim fam As cl_sysFamily = n.UserData
        sqlstr = "SELECT FamilyID FROM TabItems WHERE FamilyID = @familyID AND TabID = @tabID"
        Dim sqlCmd As New SQLiteCommand
        sqlCmd.CommandText = sqlstr
        ' FamilyID is compared as text, so the Guid is converted to its string form before
        ' matching.
        sqlCmd.Parameters.AddWithValue("@familyID", Convert.ToString(fam.FamilyGUID))
        sqlCmd.Parameters.AddWithValue("@tabID", selectedTabID)
        sqlCmd.CommandType = CommandType.Text
        sqlCmd.Connection = sqlConnection1
        Dim dr As SQLiteDataReader
        dr = sqlCmd.ExecuteReader
        If dr.HasRows Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Creates one Family row under a freshly generated GUID for the file, handed back through
    ''' familyguidRet as soon as it is made, and, unless live is True, links the family to
    ''' selectedTabID in TabItems. The thumbnail comes from a cached Images\&lt;name&gt;.jpg beside
    ''' the file, or else the preview embedded in an .rfa, or else a stock icon for other file
    ''' types.
    ''' </summary>
    Private Sub addFamRFADatatoDB(fi As FileInfo, computeParmVales As Boolean, live As Boolean, ByRef familyguidRet As String)
        Dim ver As String = ""
        Try
        Catch ex As Exception
        End Try

        ' Reduces ver to a bare year from 2013 to 2019, tested in ascending order so text naming
        ' two years keeps the earlier one; anything else stores an empty Version. For example
        ' "Revit 2016" becomes "2016".
        If ver.Contains("2013") Then
            ver = "2013"
        ElseIf ver.Contains("2014") Then
            ver = "2014"
        ElseIf ver.Contains("2015") Then
            ver = "2015"
        ElseIf ver.Contains("2016") Then
            ver = "2016"
        ElseIf ver.Contains("2017") Then
            ver = "2017"
        ElseIf ver.Contains("2018") Then
            ver = "2018"
        ElseIf ver.Contains("2019") Then
            ver = "2019"
        Else
            ver = ""
        End If
        ' ImageDate stays empty unless the thumbnail is read from the cached Images file, in which
        ' case it holds that file's last write time as text.
        Dim lastmod As String = ""

        Dim famGuid As Guid = Guid.NewGuid()
        Dim familyguid As String = famGuid.ToString
        familyguidRet = familyguid
        Dim sqlstr As String
        Dim sqlCmd As New SQLiteCommand
        Dim img As Image
        img = Nothing
        ' Cache path: C:\Lib\Door.rfa maps to C:\Lib\Images\Door.jpg. Replace is case-sensitive
        ' and matches anywhere in the name, so Door.RFA or a name without .rfa is left unchanged.
        Dim imgpath As String = fi.DirectoryName & "\Images\" & fi.Name.Replace(".rfa", ".jpg")
        If File.Exists(imgpath) Then
            Dim stream As FileStream = New FileStream(imgpath, FileMode.Open, FileAccess.Read)
            img = Image.FromStream(stream)
            ' The image is added as @0, which the INSERT further down references as (@0);
            ' whichever branch runs adds it before the named parameters are appended.
            Dim imageP As New SQLiteParameter("@0", DbType.Binary)
            imageP.Value = ConvertImage(img)
            sqlCmd.Parameters.Add(imageP)
            stream.Close()
            Dim ImgFileInfo As New FileInfo(imgpath)
            lastmod = ImgFileInfo.LastWriteTime.ToString
        Else
            Try
                If fi.Extension.ToLower = ".rfa" Then
                    ' The FBTemp folder under the user's temp path is wiped and recreated on each
                    ' extraction, so the scratch JPEG never sits beside leftovers from an earlier
                    ' run.
                    If Directory.Exists(Path.GetTempPath & "\FBTemp") = False Then
                        Directory.CreateDirectory(Path.GetTempPath & "\FBTemp")
                    Else
                        Directory.Delete(Path.GetTempPath & "\FBTemp", True)
                        Directory.CreateDirectory(Path.GetTempPath & "\FBTemp")
                    End If
                    ' Reads the embedded preview through Storage's ThumbnailImage, then halves its
                    ' size with bitmapScale.
                    Dim stge As New Storage(fi.FullName)
                    img = stge.ThumbnailImage.GetPreviewAsImage
                    img = bitmapScale(img)

                    ' Encoded as JPEG at quality 100 through GDI+, written to the temp file and
                    ' read back, so the stored bytes and the cached file both come from the JPEG.
                    Dim jpgEnc As ImageCodecInfo = ImageCodecInfo.GetImageEncoders().First(Function(enc) enc.FormatID = ImageFormat.Jpeg.Guid)
                    Dim jpgPars As New EncoderParameters(1) : jpgPars.Param(0) = New EncoderParameter(Imaging.Encoder.Quality, 100L)

                    ' FileMode.Create truncates any existing tmpjpg.jpg, and the writer is closed
                    ' before the same file is reopened for reading.
                    Dim wrt As FileStream = New FileStream(Path.GetTempPath & "\FBTemp\tmpjpg.jpg", FileMode.Create, FileAccess.ReadWrite)
                    img.Save(wrt, jpgEnc, jpgPars)
                    wrt.Close()
                    'get image from temppath
                    Dim streamT As FileStream = New FileStream(Path.GetTempPath & "\FBTemp\tmpjpg.jpg", FileMode.Open, FileAccess.Read)
                    ' ConvertImage runs while streamT is still open, because an Image made by
                    ' FromStream depends on its source stream.
                    img = Image.FromStream(streamT)
                    Dim imageP As New SQLiteParameter("@0", DbType.Binary)
                    imageP.Value = ConvertImage(img)
                    sqlCmd.Parameters.Add(imageP)
                    streamT.Close()
                    ' When readLocalImageFile is set, the thumbnail is also written to the Images
                    ' folder, the path checked at the top of this method; any failure there is
                    ' ignored and does not stop the INSERT.
                    If readLocalImageFile = True Then
                        Try
                            If Directory.Exists(fi.DirectoryName & "\Images") = False Then
                                Directory.CreateDirectory(fi.DirectoryName & "\Images")
                            End If
                            img.Save(fi.DirectoryName & "\Images\" & fi.Name.Replace(".rfa", ".jpg"))
                        Catch ex As Exception

                        End Try
                    End If
                Else
                    ' Non-.rfa files get no extracted preview: the same temp-folder reset and JPEG
                    ' round trip are applied to a stock icon chosen by extension.
                    If Directory.Exists(Path.GetTempPath & "\FBTemp") = False Then
                        Directory.CreateDirectory(Path.GetTempPath & "\FBTemp")
                    Else
                        Directory.Delete(Path.GetTempPath & "\FBTemp", True)
                        Directory.CreateDirectory(Path.GetTempPath & "\FBTemp")
                    End If
                    Dim img1 As Image
                    ' .docx gets the Word icon and .pdf the PDF icon; every other extension falls
                    ' through to the video icon.
                    If fi.Extension.ToLower = ".docx" Then
                        img1 = My.Resources.word
                    ElseIf fi.Extension.ToLower = ".pdf" Then
                        img1 = My.Resources.pdfIcon
                    Else
                        img1 = My.Resources.mp4
                    End If
                    img1 = bitmapScale(img1)
                    Dim jpgEnc As ImageCodecInfo = ImageCodecInfo.GetImageEncoders().First(Function(enc) enc.FormatID = ImageFormat.Jpeg.Guid)
                    Dim jpgPars As New EncoderParameters(1) : jpgPars.Param(0) = New EncoderParameter(Imaging.Encoder.Quality, 100L)

                    Dim wrt As FileStream = New FileStream(Path.GetTempPath & "\FBTemp\tmpjpg.jpg", FileMode.Create, FileAccess.ReadWrite)
                    img1.Save(wrt, jpgEnc, jpgPars)
                    wrt.Close()
                    'get image from temppath
                    Dim streamT As FileStream = New FileStream(Path.GetTempPath & "\FBTemp\tmpjpg.jpg", FileMode.Open, FileAccess.Read)
                    img = Image.FromStream(streamT)
                    Dim imageP As New SQLiteParameter("@0", DbType.Binary)
                    imageP.Value = ConvertImage(img)
                    sqlCmd.Parameters.Add(imageP)
                    streamT.Close()
                    If readLocalImageFile = True Then
                        Try
                            If Directory.Exists(fi.DirectoryName & "\Images") = False Then
                                Directory.CreateDirectory(fi.DirectoryName & "\Images")
                            End If
                            ' For a name without .rfa the Replace changes nothing, so spec.pdf is
                            ' cached as Images\spec.pdf, which is also the path the lookup at the
                            ' top checks for it next time.
                            img.Save(fi.DirectoryName & "\Images\" & fi.Name.Replace(".rfa", ".jpg"))
                        Catch ex As Exception

                        End Try
                    End If

                End If

            Catch ex As Exception
                ' After this message the INSERT below still runs, with the no-preview picture the
                ' folder browser shows for such a file.
                MsgBox(ex.Message.ToString & vbCrLf & ex.StackTrace.ToString)
                sqlCmd.Parameters.AddWithValue("@0", ConvertImage(My.Resources.noPreviewBMP))
            End Try
        End If

        ' The INSERT reuses sqlCmd so the @0 image parameter added above travels with the named
        ' ones appended here.
        sqlstr = "INSERT INTO [Family] ([FamilyID],[FamilyName],[FamilyPath],[Image],[ImageDate],[Version]) VALUES(@familyID, @familyName, @familyPath,(@0), @imageDate, @version)"
        sqlCmd.CommandText = sqlstr
        sqlCmd.Parameters.AddWithValue("@familyID", familyguid)
        sqlCmd.Parameters.AddWithValue("@familyName", fi.Name)
        sqlCmd.Parameters.AddWithValue("@familyPath", fi.FullName)
        sqlCmd.Parameters.AddWithValue("@imageDate", lastmod)
        sqlCmd.Parameters.AddWithValue("@version", ver)
        sqlCmd.CommandType = CommandType.Text
        sqlCmd.Connection = sqlConnection1
        sqlCmd.ExecuteNonQuery()
        ' With live False the new family is linked to the selected tab at once; with live True no
        ' TabItems row is written.
        If live = False Then
            sqlstr = "INSERT INTO [TabItems] ([TabID],[FamilyID],[Live]) VALUES(@tabID, @familyID, 'False')"
            ' A fresh command keeps the Family parameters, including the image blob, out of this
            ' INSERT.
            sqlCmd = New SQLiteCommand
            sqlCmd.CommandText = sqlstr
            sqlCmd.Parameters.AddWithValue("@tabID", selectedTabID)
            sqlCmd.Parameters.AddWithValue("@familyID", familyguid)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.Connection = sqlConnection1
            sqlCmd.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Handles a file checkbox in two modes. With fi Nothing it acts as a tree-cell event, reading
    ''' the file from n.Tag and the state from c.Checked. Otherwise the caller supplies file and
    ''' state, and c and n are not read.
    ''' </summary>
    Private Sub fileNodeChecked(c As Cell, n As Node, fi As FileInfo, checked As Boolean)
        If fi Is Nothing Then
            ' Files under a node whose text ends in "- (Live)" are skipped, so such a checkbox
            ' changes nothing in the database.
            If n.Parent.Text.EndsWith("- (Live)") Then Exit Sub
            fi = n.Tag
            If c.Checked = True Then
                checked = True
            Else
                checked = False
            End If
        End If
        Dim libname As String = Nothing
        Dim libfolder As String = Nothing
        Dim fammd5 As String = Nothing
        'does entry exist in family table
        Dim guid As String = doesfamilyExitinDB(fi, libname, libfolder, fammd5)
        Dim sqlstr As String
        Dim sqlCmd As SQLiteCommand
        If checked = True Then
            ' In VB, = Nothing on a String is also true for an empty string, so both mean no
            ' Family row here; the unchecked branch uses Is Nothing, which matches only Nothing.
            If guid = Nothing Then
                'add database record for family and get guid
                addFamRFADatatoDB(fi, True, False, guid)
            Else
                'check if in tabitems
                If checkIfFamilyExistsInTabItems(selectedTabID, guid) = False Then
                    sqlstr = "INSERT INTO [TabItems] ([TabID],[FamilyID],[Live]) VALUES(@tabID, @familyID, 'False')"
                    sqlCmd = New SQLiteCommand
                    sqlCmd.CommandText = sqlstr
                    sqlCmd.Parameters.AddWithValue("@tabID", selectedTabID)
                    sqlCmd.Parameters.AddWithValue("@familyID", guid)
                    sqlCmd.CommandType = CommandType.Text
                    sqlCmd.Connection = sqlConnection1
                    sqlCmd.ExecuteNonQuery()

                End If
            End If
            'do metadata extract here
            If fi.FullName.ToLower.EndsWith(".rfa") = True Then
                If autoIndex = True Then
                    dataMineFamily(fi, guid)
                End If
            End If

        Else
            ' Unchecking a file that has no Family row does nothing.
            If guid Is Nothing Then Exit Sub
            'delete from tabitems
            sqlstr = "DELETE FROM [TabItems] WHERE TabID = @tabID AND FamilyID = @familyID"
            sqlCmd = New SQLiteCommand
            sqlCmd.CommandText = sqlstr
            sqlCmd.Parameters.AddWithValue("@tabID", selectedTabID)
            sqlCmd.Parameters.AddWithValue("@familyID", guid)
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.Connection = sqlConnection1
            sqlCmd.ExecuteNonQuery()
            'delete from family, parmeters, famtypes
            Dim s As Boolean = isFamilyStillReferenceed(guid, False, "")
            If s = False Then
                sqlstr = "DELETE FROM [Family] WHERE FamilyID = @familyID"
                sqlCmd = New SQLiteCommand
                sqlCmd.CommandText = sqlstr
                sqlCmd.Parameters.AddWithValue("@familyID", guid)
                sqlCmd.CommandType = CommandType.Text
                sqlCmd.Connection = sqlConnection1
                sqlCmd.ExecuteNonQuery()
                sqlstr = "DELETE FROM [FamilyTypes] WHERE FamilyID = @familyID"
                sqlCmd = New SQLiteCommand
                sqlCmd.CommandText = sqlstr
                sqlCmd.Parameters.AddWithValue("@familyID", guid)
                sqlCmd.CommandType = CommandType.Text
                sqlCmd.Connection = sqlConnection1
                sqlCmd.ExecuteNonQuery()
                sqlstr = "DELETE FROM [Parameters] WHERE FamilyID = @familyID"
                sqlCmd = New SQLiteCommand
                sqlCmd.CommandText = sqlstr
                sqlCmd.Parameters.AddWithValue("@familyID", guid)
                sqlCmd.CommandType = CommandType.Text
                sqlCmd.Connection = sqlConnection1
                sqlCmd.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True as soon as any TabItems row, in any tab, names the family. Otherwise it returns
    ''' False; with live True it first purges every family whose file sits directly in FolderPath
    ''' and has no TabItems row anywhere.
    ''' </summary>
    Private Function isFamilyStillReferenceed(familyguid As String, live As Boolean, FolderPath As String) As Boolean
        'does item exist in taggged items
        Dim sqlstr As String = "SELECT FamilyID FROM [TabItems] WHERE FamilyID = @familyID"
        Dim sqlCmd As New SQLiteCommand
        sqlCmd.CommandText = sqlstr
        sqlCmd.Parameters.AddWithValue("@familyID", familyguid)
        sqlCmd.CommandType = CommandType.Text
        sqlCmd.Connection = sqlConnection1
        Dim dr As SQLiteDataReader
        dr = sqlCmd.ExecuteReader
        If dr.HasRows Then
            'has not been deleted, so return
            Return True
        End If
        'reach here if live
        If live = True Then
            ' Keeps the IDs whose file's directory equals FolderPath exactly. With FolderPath
            ' C:\Lib\Doors, C:\Lib\Doors\A.rfa matches but C:\Lib\Doors\Sub\B.rfa does not. The
            ' comparison is case-sensitive, and DirectoryName carries no trailing backslash.
            sqlstr = "SELECT FamilyPath, FamilyID FROM [Family]"
            sqlCmd = New SQLiteCommand
            sqlCmd.CommandText = sqlstr
            sqlCmd.CommandType = CommandType.Text
            sqlCmd.Connection = sqlConnection1
            dr = sqlCmd.ExecuteReader
            ' IDs are gathered first and deleted afterwards, so no delete runs while this reader
            ' is still iterating Family.
            Dim guidList As New List(Of String)
            If dr.HasRows Then


                Do While dr.Read
                    Dim fipath As New FileInfo(dr.GetString(0))
                    If fipath.DirectoryName = FolderPath Then
                        guidList.Add(dr.GetString(1))
                    End If
                Loop
            End If
            For Each guid In guidList
                sqlstr = "SELECT FamilyID FROM [TabItems] WHERE FamilyID = @familyID"
                sqlCmd = New SQLiteCommand
                sqlCmd.CommandText = sqlstr
                sqlCmd.Parameters.AddWithValue("@familyID", guid)
                sqlCmd.CommandType = CommandType.Text
                sqlCmd.Connection = sqlConnection1
                dr = sqlCmd.ExecuteReader
                If dr.HasRows Then

                    'do nothing
                Else
                    'delete from the tables
                    sqlstr = "DELETE FROM [Family] WHERE FamilyID = @familyID"
                    sqlCmd = New SQLiteCommand
                    sqlCmd.CommandText = sqlstr
                    sqlCmd.Parameters.AddWithValue("@familyID", guid)
                    sqlCmd.CommandType = CommandType.Text
                    sqlCmd.Connection = sqlConnection1
                    sqlCmd.ExecuteNonQuery()
                    sqlstr = "DELETE FROM [FamilyTypes] WHERE FamilyID = @familyID"
                    sqlCmd = New SQLiteCommand
                    sqlCmd.CommandText = sqlstr
                    sqlCmd.Parameters.AddWithValue("@familyID", guid)
                    sqlCmd.CommandType = CommandType.Text
                    sqlCmd.Connection = sqlConnection1
                    sqlCmd.ExecuteNonQuery()
                    sqlstr = "DELETE FROM [Parameters] WHERE FamilyID = @familyID"
                    sqlCmd = New SQLiteCommand
                    sqlCmd.CommandText = sqlstr
                    sqlCmd.Parameters.AddWithValue("@familyID", guid)
                    sqlCmd.CommandType = CommandType.Text
                    sqlCmd.Connection = sqlConnection1
                    sqlCmd.ExecuteNonQuery()
                End If
            Next

        End If
        ' The sweep does not change the result: this point always returns False, including when
        ' familyguid itself was among the rows just deleted.
        Return False
    End Function

    ''' <summary>
    ''' Loads a comma-separated parameter export. The first non-blank line is the header, and each
    ''' later non-blank line is one family type. Every type row becomes a FamilyTypes row under
    ''' famID, and with computeParms True it also gets one Parameters row per header column.
    ''' </summary>
    Private Sub FamTxtFiletoDB(txtfile As String, famID As String, computeParms As Boolean, famname As String)
        Dim sReader As New StreamReader(txtfile)
        Dim firstline As Boolean = False
        Dim delim As String = "##"
        Dim typeList As New List(Of cl_txtcatparmds)
        Dim ln = sReader.ReadLine
        Do While Not ln Is Nothing
            ' Blank lines are skipped anywhere in the file, so a leading blank line never becomes
            ' the header.
            If ln = "" Then
                ln = sReader.ReadLine
            Else
                If firstline = False Then
                    ' Header entries take the form name##type##unit; for example Width##Length##mm
                    ' gives PName Width, PType Length, PUnit mm. Empty entries, such as one after
                    ' a trailing comma, are dropped.
                    Dim parmArray() = Split(ln, ",")
                    For Each s In parmArray
                        If s <> "" Then
                            Dim sarray() = Split(s, delim)
                            Dim catParm As New cl_txtcatparmds

                            catParm.PName = sarray(0)
                            catParm.PType = sarray(1)
                            catParm.PUnit = sarray(2)
                            typeList.Add(catParm)
                        End If
                    Next
                    firstline = True
                Else
                    Dim ArrayValues() = Split(ln, ",")
                    ' Column 0 is the type name; columns from 1 onward line up with typeList in
                    ' header order.
                    Dim familyTypeName As String = ArrayValues(0)
                    ' Progress shows the type name with quotes removed, while the FamilyTypes row
                    ' below stores it as read.
                    bkgrdwkInfo.Name = famname
                    bkgrdwkInfo.Type = removeQuotes(familyTypeName)
                    BackgroundWorker1.ReportProgress(0)
                    'update progress
                    Dim familyTypeID As Guid = Guid.NewGuid()
                    Dim s As String = familyTypeID.ToString
                    ' The type's new GUID is spliced into the SQL text and reused as typeID for
                    ' each of its Parameters rows, tying them to this type.
                    Dim sqlstr As String = "INSERT INTO [FamilyTypes] ([TypeID],[FamilyID],[TypeName]) VALUES('" & s & "', @famID, @typeName)"
                    Dim sqlCmd As New SQLiteCommand
                    sqlCmd.CommandText = sqlstr
                    sqlCmd.Parameters.AddWithValue("@famID", famID)
                    sqlCmd.Parameters.AddWithValue("@typeName", familyTypeName)
                    sqlCmd.CommandType = CommandType.Text
                    sqlCmd.Connection = sqlConnection1
                    sqlCmd.ExecuteNonQuery()
                    If computeParms = True Then
                        'add the paramters and param values 
                        Dim cnt As Integer = 1
                        ' cnt starts at 1 to skip the type-name column. The row "Type A",900,2100
                        ' under header Width##Length##mm,Height##Length##mm stores Width=900, then
                        ' Height=2100.
                        For Each parm In typeList
                            Dim parmName As String = ""
                            Dim parmUnit As String = ""
                            Dim parmType As String = ""
                            Dim parmVal As String = ""
                            ' If a row has fewer values than header columns, the out-of-range read
                            ' is swallowed and the parameter is still stored, with its name, unit
                            ' and type but an empty value.
                            Try
                                parmName = parm.PName
                                parmUnit = parm.PUnit
                                parmType = parm.PType
                                parmVal = ArrayValues(cnt)
                            Catch ex As Exception

                            End Try
                            cnt = cnt + 1
                            Dim familyParmID As Guid = Guid.NewGuid()
                            Dim sparm As String = familyParmID.ToString
                            sqlstr = "INSERT INTO [Parameters] ([parmID],[typeID],[familyID],[parmName],[parmUnit],[parmType],[parmValue]) VALUES('" & sparm & "', '" & s & "', @famID, @parmName, @parmUnit, @parmType, @parmValue)"
                            sqlCmd = New SQLiteCommand
                            sqlCmd.CommandText = sqlstr
                            sqlCmd.Parameters.AddWithValue("@famID", famID)
                            sqlCmd.Parameters.AddWithValue("@parmName", parmName)
                            sqlCmd.Parameters.AddWithValue("@parmUnit", parmUnit)
                            sqlCmd.Parameters.AddWithValue("@parmType", parmType)
                            sqlCmd.Parameters.AddWithValue("@parmValue", parmVal)
                            sqlCmd.CommandType = CommandType.Text
                            sqlCmd.Connection = sqlConnection1
                            sqlCmd.ExecuteNonQuery()
                        Next
                    End If
                End If
                ln = sReader.ReadLine
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Returns a new bitmap half the size of img and leaves img itself undisposed; with no declared
    ''' return type the result is typed Object. A 512×384 preview becomes 256×192. Odd sides go
    ''' through VB's round-half-to-even conversion, so both 255 and 257 give 128.
    ''' </summary>
    Public Function bitmapScale(img As Image)
        Dim perc As Single = Single.Parse(0.5)
        Dim myBitmap As New Bitmap(img)
        Dim sizeX As Integer = myBitmap.Width * perc
        Dim sizeY As Integer = myBitmap.Height * perc
        Dim bitmapResized As New Bitmap(sizeX, sizeY)
        Dim objGraphics As Graphics = Graphics.FromImage(bitmapResized)
        ' The destination is one pixel larger than the canvas so the scaled image reaches the last
        ' row and column; the overhang is clipped.
        objGraphics.DrawImage(myBitmap, 0, 0, bitmapResized.Width + 1, bitmapResized.Height + 1)
        objGraphics.Dispose()
        myBitmap.Dispose()
        Return bitmapResized
    End Function
    ''' <summary>
    ''' gdi32 DeleteObject frees the GDI handle that Bitmap.GetHbitmap creates, which the garbage
    ''' collector does not release.
    ''' </summary>
    Private Declare Function DeleteObject Lib "gdi32.dll" (ByVal hObject As IntPtr) As Boolean
    ''' <summary>
    ''' Hands a GDI+ bitmap to the WPF JPEG encoder through an HBITMAP, which is deleted once copied.
    ''' </summary>
    Public Shared Function ConvertBitmapToBitmapSource(bmp As Bitmap) As System.Windows.Media.Imaging.BitmapSource
        ' An empty rectangle selects the whole bitmap and FromEmptyOptions keeps its size;
        ' CreateBitmapSourceFromHBitmap copies the pixels, so the HBITMAP can be deleted right
        ' after.
        Dim hBmp As IntPtr = bmp.GetHbitmap()
        Try
            Return System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(hBmp, IntPtr.Zero, System.Windows.Int32Rect.Empty, System.Windows.Media.Imaging.BitmapSizeOptions.FromEmptyOptions)
        Finally
            ' Runs even when the conversion throws, so each call leaves no GDI handle behind.
            DeleteObject(hBmp)
        End Try
    End Function
End Class

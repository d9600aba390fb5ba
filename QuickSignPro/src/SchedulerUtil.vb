Option Strict Off
Imports System.IO
Imports CelabsAPI
Imports System.Collections.Generic

''' <summary>
''' Turns a WebLoaderProject into a CelabsAPI content object and writes it, with the layout pages,
''' into DestDir\browser.
''' </summary>
Public Class SchedulerUtil

   ''' <summary>
   ''' Returns True on every path; problems are reported only through errList. Media full paths are
   ''' appended to the ByRef lists without duplicates, so those lists and errList must not be
   ''' Nothing.
   ''' </summary>
   Public Shared Function DoPublish(ByVal schedName As String, ByVal wlp As WebLoaderProject, ByVal DestDir As String, ByRef VideosToCopy As List(Of String), ByRef ImagesToCopy As List(Of String), ByRef errList As List(Of String)) As Boolean
      Dim ret As Boolean = True
      Dim errMsg As String = ""

      ' Get the scheduler content object
      Dim content As New CelabsAPI.content("", schedName, False)

      ' Add the schedules
      content.servers = New CelabsAPI.content_server_element()
      content.servers.server_items.Add(New CelabsAPI.server_item_element(0, "$CCMSERVER$/$FILE$"))

      ' Make a data dir where the layout html and swf files are located
      Dim subDirName As String = String.Format("{0}/browser", DestDir)
      ' A failure here only adds an error; the later copies and the content file write into this
      ' folder then fail and add their own errors.
      If (Directory.Exists(subDirName) = False) Then
         Try
            Directory.CreateDirectory(subDirName)
         Catch ex As Exception
            errList.Add(String.Format("Failed to create {0} directory: ", subDirName))
         End Try
      End If

      ' Create a list of all the playlists and layouts used
      ' (Note we always want the default layout and playlist)
      Dim allPlaylistNames As New List(Of String)
      Dim allLayoutNames As New List(Of String)
      If (wlp.default_pl.Length <> 0) AndAlso (wlp.default_pl <> "<none>") Then
         allPlaylistNames.Add(wlp.default_pl)
      End If
      If (wlp.default_layout.Length <> 0) AndAlso (wlp.default_layout <> "<none>") Then
         allLayoutNames.Add(wlp.default_layout)
      End If
      ' Names are deduplicated so each playlist and layout has one position; the IndexOf lookups
      ' further down depend on this order.
      For Each sched As WLPSchedule In wlp.schedules
         If (sched.playlist_name.Length <> 0) AndAlso (sched.playlist_name <> "<none>") AndAlso (allPlaylistNames.Contains(sched.playlist_name) = False) Then
            allPlaylistNames.Add(sched.playlist_name)
         End If
         If (sched.layout_name.Length <> 0) AndAlso (sched.layout_name <> "<none>") AndAlso (allLayoutNames.Contains(sched.layout_name) = False) Then
            allLayoutNames.Add(sched.layout_name)
         End If
      Next

      ' Build all the data for each playlist
      Dim mediaTable As DTMedia = Main.DataManager.DataTableMedia
      Dim imagesTable As DTImages = Main.DataManager.DataTableImages
      Dim channelInfoTable As DTChannelInfo = Main.DataManager.DataTableChannelInfo
      Dim pindex As Integer = 0
      Dim findex As Integer = 0
      For Each plName As String In allPlaylistNames

         ' Build up the playlist
         Dim pt As DTPlaylistInfo = Main.DataManager.DataTablePlaylistInfo
         ' Find uses the table's primary key and returns Nothing when no row matches.
         Dim dr As DataRow = pt.Table.Rows.Find(plName)
         Dim plObj As New PlayListObj

         Dim fileFullName As String = ""
         Dim fileFullNameIndex As Integer = 0
         If (IsNothing(dr) = False) Then
            ' Add the playlist items
            Dim plRead As New content_playlist_element(pindex, plName)
            pindex = pindex + 1

            ' De-serialize the play list data to create playlist
            Dim jsonPlayList As String = CType(pt.GetData(dr, 2, ""), String)
            ' An empty JSON value still adds the playlist below, with no items.
            If (jsonPlayList.Length <> 0) Then
               plObj = PlayListObj.DeSerialize(jsonPlayList)

               ' Add the image/video file to the layout content 
               For i As Integer = 0 To plObj.PlayList.Count - 1
                  Dim plItem As PlaylistItem = plObj.PlayList(i)
                  If (plItem.Type = PlaylistItem.PlaylistItemType.pliImage) Then
                     fileFullName = plItem.FileName

                     ' Get the file from the image table and get its full name
                     Dim ir As DataRow = imagesTable.Table.Rows.Find(fileFullName)
                     ' An image missing from the image table is skipped with no entry in errList.
                     If (IsNothing(ir) = False) Then
                        fileFullName = CType(mediaTable.GetData(ir, 1, fileFullName), String)

                        ' Add a reference to the file in the content
                        If (AddFileToContent(content, "img", fileFullName, fileFullNameIndex, errMsg) = True) Then
                           ' Add to list of files to copy
                           If (ImagesToCopy.Contains(fileFullName) = False) Then
                              ImagesToCopy.Add(fileFullName)
                           End If
                           ' Reference the file in the playlist
                           plRead.pl_items.Add(New CelabsAPI.pl_item_element("img", fileFullNameIndex, plItem.Duration))
                        Else
                           ' skip this // no file to add
                           Continue For
                        End If
                     End If
                  ElseIf (plItem.Type = PlaylistItem.PlaylistItemType.pliVideo) Then
                     ' This is a pain, I need the file name
                     fileFullName = plItem.FileName

                     ' Get the file from the media table and get its full name
                     Dim mr As DataRow = mediaTable.Table.Rows.Find(fileFullName)
                     If (IsNothing(mr) = False) Then
                        fileFullName = CType(mediaTable.GetData(mr, 1, fileFullName), String)

                        ' Add a reference to the file in the content
                        If (AddFileToContent(content, "vid", fileFullName, fileFullNameIndex, errMsg) = True) Then
                           ' Add to list of files to copy
                           If (VideosToCopy.Contains(fileFullName) = False) Then
                              VideosToCopy.Add(fileFullName)
                           End If
                           ' Reference the file in the playlist
                           plRead.pl_items.Add(New CelabsAPI.pl_item_element("vid", fileFullNameIndex, -1))
                        Else
                           errList.Add("File not found: " + fileFullName)
                        End If
                     Else
                        errList.Add("File no longer available: " + fileFullName)
                     End If
                  ElseIf (plItem.Type = PlaylistItem.PlaylistItemType.pliChannelTuner) Then
                     ' Channel items are not published; one error is added per such item.
                     errList.Add("Channel types not currently supported  in playlist: " + plName)
                  End If
               Next
            End If

            content.playlists.Add(plRead)
         Else
            errList.Add("Playlist not found: " + plName)
         End If
      Next

      ' Build all the data for each layout
      ' Make a data dir where the layout html and swf files are located
      subDirName = String.Format("{0}/browser", DestDir)
      If (Directory.Exists(subDirName) = False) Then
         Try
            Directory.CreateDirectory(subDirName)
         Catch ex As Exception
            errList.Add(String.Format("Failed to create {0} directory: ", subDirName))
         End Try
      End If

      Dim lindex As Integer = 0
      ' One temp folder serves every layout; it is wiped and recreated after each, so
      ' GetLayoutFileList sees only the current layout's files. If it cannot be made, the name is
      ' "" and each layout reports the error below.
      Dim tempDirName As String = TempFolder.CreateEmptyRandomTempFolder(errMsg)
      For Each lName As String In allLayoutNames

         ' Build up the layout
         Dim bt As DTTemplateInfo = Main.DataManager.DataTableTemplateInfo
         Dim dr As DataRow = bt.Table.Rows.Find(lName)

         Dim fileFullName As String = ""
         Dim fileFullNameIndex As Integer = 0
         If (IsNothing(dr) = False) Then
            ' Add the layout items
            Dim layRead As New content_layout_element(lindex, lName)
            lindex = lindex + 1

            ' De-serialize the layout data and re-generate the layout website
            Dim jsonLayoutData As String = CType(bt.GetData(dr, 2, ""), String)
            If (jsonLayoutData.Length <> 0) Then
               Dim layoutData As EvlaLia.LayoutCanvas = EvlaLia.LayoutCanvas.DeSerialize(jsonLayoutData)
               If (IsNothing(layoutData) = True) Then
                  errList.Add("Invalid layout: " + lName)
               Else

                  ' Do we have a video zone?
                  Dim vz As EvlaLia.LZVideoMP500 = Nothing
                  ' Only the first video zone is swapped for its text zone and used for the video
                  ' areas; any others stay as they are.
                  For i As Integer = 0 To layoutData.LayoutZones.Count - 1
                     Dim lz As EvlaLia.LayoutZone = layoutData.LayoutZones(i)
                     If (TypeOf lz Is EvlaLia.LZVideoMP500) Then
                        ' Replace the video zone with a text zone
                        Dim vtmp As EvlaLia.LZVideoMP500 = DirectCast(lz, EvlaLia.LZVideoMP500)
                        Dim lzt As EvlaLia.LZText = vtmp.GetLZText
                        ' The swap is made before GenerateWebSite, so the generated pages contain
                        ' the text zone in place of the video zone.
                        layoutData.LayoutZones(i) = lzt
                        vz = vtmp
                        Exit For
                     End If
                  Next

                  If (tempDirName.Length <> 0) Then
                     ' Generate the website
                     Dim mpw As New EvlaLia.MP500Website(0, 0, 1024, 768)
                     ' The web-safe name is also used at the layout playlist entry below; the two
                     ' must stay the same.
                     If (mpw.GenerateWebSite(layoutData, EvlaLia.WebsiteUtil.WebSafeName(lName), tempDirName, lName, errMsg) = False) Then
                        ' Error -- skip this layout
                        errList.Add("Failed to create layout: " + lName)
                        Util.DeleteDirAndSubDirs(tempDirName)
                        If (Directory.Exists(tempDirName) = False) Then
                           Try
                              Directory.CreateDirectory(tempDirName)
                           Catch ex As Exception
                              errList.Add("Failed to create temp directory:" + tempDirName)
                           End Try
                        End If
                        ' Continue For skips the cleanup at the end of the loop, which is why the
                        ' folder is wiped and recreated just above.
                        Continue For
                     End If

                     ' Compute the video area
                     If (IsNothing(vz) = False) Then
                        ' Compute for absolute layout
                        Dim a As EvlaLia.LayoutArea = mpw.ComputeAbsoluteLayoutVideoAreas(layoutData.CanvasWidth, layoutData.CanvasHeight, 1920, 1080, vz)
                        layRead.vid_area_1080 = New CelabsAPI.layout_vid_area_element(a.X, a.Y, a.Width, a.Height)

                        ' Compute for absolute layout
                        a = mpw.ComputeAbsoluteLayoutVideoAreas(layoutData.CanvasWidth, layoutData.CanvasHeight, 1280, 720, vz)
                        layRead.vid_area_720 = New CelabsAPI.layout_vid_area_element(a.X, a.Y, a.Width, a.Height)

                        ' compute for relative layout
                        a = mpw.ComputeRelativeLayoutVideoAreas(layoutData.CanvasWidth, layoutData.CanvasHeight, 1920, 1080, vz)
                        layRead.vid_area_pct = New CelabsAPI.layout_vid_area_element(a.X, a.Y, a.Width, a.Height)
                     End If

                     ' Add the layout files (html, tz and swf) to the content root and scheduler data dir
                     ' Get the list of layout files
                     Dim flist As New List(Of String)
                     ' Only the top level of tempDir\browser is listed, so GenerateWebSite output
                     ' must land there.
                     If (GetLayoutFileList(tempDirName, flist) = True) Then
                        For Each f As String In flist

                           ' Add the file to the content
                           If (AddFileToContent(content, "html", f, fileFullNameIndex, errMsg) = True) Then

                              ' Copy raw files to the data directory
                              Try
                                 ' Overwrite is on, so publishing again replaces files of the same
                                 ' name.
                                 File.Copy(f, String.Format("{0}\{1}", subDirName, Path.GetFileName(f)), True)
                              Catch ex As Exception
                                 errList.Add(String.Format("Unable to copy {0} ", f))
                              End Try

                              ' associate the file with the layout
                              layRead.layout_files.lo_files.Add(New CelabsAPI.lo_file_element("html", fileFullNameIndex))

                           End If
                        Next
                     Else
                        errList.Add("Unable to copy layout files: " + lName)
                     End If
                     layRead.layout_playlist.lo_pl_items.Add(New CelabsAPI.lo_pl_item_element(EvlaLia.WebsiteUtil.WebSafeName(lName) + ".html", -1))

                     content.layouts.Add(layRead)

                  Else
                     errList.Add("Cannot create temporary folder for layout generation")
                  End If
               End If
            Else
               errList.Add("No layout data: " + lName)
            End If
         Else
            errList.Add("Layout not found: " + lName)
         End If

         ' Remove all temp files
         Util.DeleteDirAndSubDirs(tempDirName)
         If (Directory.Exists(tempDirName) = False) Then
            Try
               Directory.CreateDirectory(tempDirName)
            Catch ex As Exception
               errList.Add("Failed to create temp directory:" + tempDirName)
            End Try
         End If
      Next

      ' Delete tempdir
      If (Directory.Exists(tempDirName) = True) Then
         Try
            ' The non-recursive Delete needs an empty folder; the loop leaves it freshly
            ' recreated.
            Directory.Delete(tempDirName)
         Catch ex As Exception
            errList.Add("Failed to delete temp directory:" + tempDirName)
         End Try
      End If


      If (wlp.default_pl.Length <> 0) AndAlso (wlp.default_pl <> "<none>") Then
         content.schedule.default_pindex = allPlaylistNames.IndexOf(wlp.default_pl)
      End If
      If (wlp.default_layout.Length <> 0) AndAlso (wlp.default_layout <> "<none>") Then
         content.schedule.default_lindex = allLayoutNames.IndexOf(wlp.default_layout)
      End If
      For Each sched As WLPSchedule In wlp.schedules

         ' Create non-repeating schedule item
         Dim sItem As New CelabsAPI.sched_item_element(-1, sched.start_time, sched.end_time)

         ' Add the playlist and layout numbers
         If (sched.playlist_name.Length <> 0) AndAlso (sched.playlist_name <> "<none>") Then
            sItem.pindex = allPlaylistNames.IndexOf(sched.playlist_name)
         Else
            sItem.pindex = -1
         End If
         If (sched.layout_name.Length <> 0) AndAlso (sched.layout_name <> "<none>") Then
            sItem.lindex = allLayoutNames.IndexOf(sched.layout_name)
         Else
            sItem.lindex = -1
         End If

         ' Add the layout items
         If (sched.daily_enabled = True) Then

            ' Add entries for each day
            ' This function does the odd magic to compute times
            Dim r As New List(Of WLPSchedule.TriggerLineObj)
            ' If the triggers cannot be computed, the item is still added below with no day
            ' entries.
            If (sched.GetAllTriggerLineObjectsForEnabledDays(True, r, errMsg) = True) Then
               For Each tlo As WLPSchedule.TriggerLineObj In r

                  ' Add day item
                  Dim dItem As New CelabsAPI.day_item_element()
                  dItem.day = CelabsAPI.day_item_element.DayNumberToString(tlo.Day)
                  ' Any nonzero OnMode counts as "on".
                  dItem.mode = CType(IIf(tlo.OnMode <> 0, "on", "off"), String)

                  ' Seconds since midnight to "h:mm": 30645 gives h = 8 and m = 30, so "8:30".
                  ' Hours are not padded, and leftover seconds are dropped.
                  Dim h As Integer = CInt(Math.Floor(tlo.Seconds / 3600))
                  Dim m As Integer = CInt(Math.Floor((tlo.Seconds - (h * 3600)) / 60))
                  dItem.time = String.Format("{0}:{1:00}", h, m)

                  sItem.day_items.Add(dItem)
               Next
            End If
         End If

         content.schedule.sched_items.Add(sItem)
      Next

      ' Set the content.id field to a hash number, or the version number
      Dim sg As String = content.Serialize()
      ' The hash is taken before id is assigned, so identical content always yields the same id.
      content.id = MakeHexHash(sg)

      ' Write out a copy of the content for CelabsAPI back end testing
      Dim jsonContent As String = content.Serialize()
      If (EvlaLia.FileUtils.StringToFile(jsonContent, subDirName & "\SchedulerContent.xml", errMsg) = False) Then
         errList.Add(String.Format("Unable to copy SchedulerContent.xml to {0} ", subDirName))
      End If

      Return ret


   End Function

   ''' <summary>
   ''' Entries are matched by file name without directory, plus type, so two files with the same
   ''' name share one entry. A new entry's index equals its position in f_items. Returns False if
   ''' the file is missing or cannot be hashed.
   ''' </summary>
   Private Shared Function AddFileToContent(ByRef cnt As CelabsAPI.content, ByVal type As String, ByVal filefullname As String, ByRef findex As Integer, ByRef errmsg As String) As Boolean

      Dim fileName As String = Path.GetFileName(filefullname)

      ' Look for the file in the existing list of files 
      Dim index As Integer = 0
      For Each fl As file_item_element In cnt.files.f_items
         If (fl.file = fileName AndAlso fl.type = type) Then
            findex = index
            Return True
         End If
         index = index + 1
      Next

      ' File not found -- check to see if file exists
      Dim fi As New FileInfo(filefullname)
      If (fi.Exists = False) Then
         errmsg = "File not found, " & filefullname
         Return False
      End If

      findex = index
      If (type = "html") Then
         Dim retHash As Boolean = True
         Dim b As String = ""

         Dim rs As FileStream = Nothing
         Try
            rs = New FileStream(filefullname, FileMode.Open)
            b = CelabsAPI.MD5Sum.FromFileStream(rs)
            ' Only the first 4 hex characters of the MD5 are stored.
            b = b.Substring(0, 4)
         Catch ex As Exception
            retHash = False
         End Try
         ' The stream is closed whether or not hashing succeeded.
         If (IsNothing(rs) = False) Then
            rs.Close()
         End If

         If (retHash = True) Then
            ' CType of a length above Integer.MaxValue throws OverflowException, which is not
            ' caught here.
            cnt.files.f_items.Add(New CelabsAPI.file_item_element(findex, 0, type, fileName, CType(fi.Length, Integer), "", b))
         Else
            Return False               'error could not create hash
         End If
      Else
         cnt.files.f_items.Add(New CelabsAPI.file_item_element(findex, 0, type, fileName, CType(fi.Length, Integer), ""))
      End If
      Return True

   End Function

   ''' <summary>
   ''' MD5 of the string's data, returned as hex text.
   ''' </summary>
   Private Shared Function MakeHexHash(ByVal strData As String) As String
      Dim hash As New EncryptionClassLibrary.Encryption.Hash(EncryptionClassLibrary.Encryption.Hash.Provider.MD5)
      Dim data As New EncryptionClassLibrary.Encryption.Data(strData)
      Return hash.Calculate(data).Hex


   End Function

   ''' <summary>
   ''' Lists topdir\browser, top level only, appending to fileList. Returns False if the folder is
   ''' missing or cannot be read.
   ''' </summary>
   Private Shared Function GetLayoutFileList(ByVal topdir As String, ByRef fileList As List(Of String)) As Boolean
      Dim ret As Boolean = False
      Try
         Dim di As New DirectoryInfo(topdir & "/browser")
         Dim fi As IO.FileInfo() = di.GetFiles("*.*", SearchOption.TopDirectoryOnly)
         For Each f As FileInfo In fi
            fileList.Add(f.FullName)
         Next

         ret = True

      Catch ex As Exception
      End Try
      Return ret

   End Function


End Class

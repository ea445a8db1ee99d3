' Displays details of the disc in a burning device: disc, media and session status, free, used and
' capacity space in physical and logical form, and a tree of sessions and tracks. ShowDiscInfo
' stores the device in mobjDevice and calls PopulateDiscInfo, which fills the labels and then
' calls PopulateTrackInfo to build the tree. The form is then shown modeless and owned by the
' caller's form. Both populate routines use mobjDevice without checking it, so ShowDiscInfo has to
' run first, and the Closed handler clears the reference again.
Imports System.Windows.Forms
Imports SelviTor.NMSDVDNet

Namespace NMSDVDNet.VBSamples.DataWriter
Public Class frmDiscInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Device being shown. ShowDiscInfo sets it, both populate routines read it, and the Closed
    ''' handler sets it to Nothing.
    ''' </summary>
    Dim mobjDevice As SelviTor.NMSDVDNet.IDevice

#Region "UI Events"

    ''' <summary>
    ''' Closing the form raises Closed, where the device reference is released.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Drops the device reference when the form closes, so it is not held after that. The form
    ''' cannot be refilled unless ShowDiscInfo is called again.
    ''' </summary>
    Private Sub frmDiscInfo_Closed(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        mobjDevice = Nothing
    End Sub

#End Region


    ''' <summary>
    ''' The device is queried synchronously on the calling thread, so the parent shows a wait cursor
    ''' until every label and the track tree are filled.
    ''' </summary>
    Public Sub ShowDiscInfo(ByVal objDevice As SelviTor.NMSDVDNet.IDevice, ByVal frmParent As System.Windows.Forms.Form)

        mobjDevice = objDevice

        frmParent.Cursor = Cursors.WaitCursor

        Call PopulateDiscInfo()
        frmParent.Cursor = Cursors.Arrow
        ' Show with an owner opens the form modeless above the parent and returns at once, unlike
        ' ShowDialog.
        Me.Show(frmParent)


    End Sub

    Private Sub PopulateDiscInfo()
        Dim intBlocks As UInteger
        Dim longBytes As UInt64

        ' Refreshes the device before GetDiscInfo is read, so the values below are taken after the
        ' refresh.
        mobjDevice.Refresh(True)

        Dim objDiskInfo As SelviTor.NMSDVDNet.IDiscInfo
        objDiskInfo = mobjDevice.GetDiscInfo

        'status of the disc 
        Select Case objDiskInfo.GetDiscStatus
            Case SelviTor.NMSDVDNet.IDiscInfo.eDiscStatus.DISC_EMPTY
                lblValueDiscStatus.Text = "Empty Disc."
            Case SelviTor.NMSDVDNet.IDiscInfo.eDiscStatus.DISC_INCOMPLETE
                lblValueDiscStatus.Text = "Incomplete Disc."
            Case SelviTor.NMSDVDNet.IDiscInfo.eDiscStatus.DISC_COMPLETE
                lblValueDiscStatus.Text = "Completed Disc."
            ' DISC_OTHER leaves the label with whatever text it already had, from the designer or
            ' an earlier call.
            Case SelviTor.NMSDVDNet.IDiscInfo.eDiscStatus.DISC_OTHER
                'do nothing as it needs more details
            Case Else
                lblValueDiscStatus.Text = "Unknown Status."
        End Select


        'cd disc type

        Select Case objDiskInfo.GetCDDiscType
            Case SelviTor.NMSDVDNet.IDiscInfo.eCDDiscType.CDDISC_CDROM
                lblValueCDDiscType.Text = "CDROM / CDDA Format."
            Case SelviTor.NMSDVDNet.IDiscInfo.eCDDiscType.CDDISC_CDI
                lblValueCDDiscType.Text = "CDI Format."
            Case SelviTor.NMSDVDNet.IDiscInfo.eCDDiscType.CDDISC_CDXA
                lblValueCDDiscType.Text = "CDROM XA Format."
            Case SelviTor.NMSDVDNet.IDiscInfo.eCDDiscType.CDDISC_UNKNOWN
                lblValueCDDiscType.Text = "Unknown"
            ' CDDISC_UNKNOWN shows "Unknown", while any value not listed here shows "N/A.", so the
            ' two cases stay distinct on screen.
            Case Else
                lblValueCDDiscType.Text = "N/A."
        End Select


        'get the type of media 

        Dim eMedia As SelviTor.NMSDVDNet.IDiscInfo.eMediaType
        eMedia = objDiskInfo.GetMediaType

        ' Each media enum value is checked in turn. DVD_NO_CD is shown as "No Media", and any
        ' value not listed falls through to "Unknown".
        If eMedia = SelviTor.NMSDVDNet.IDiscInfo.eMediaType.CDROM Then
            lblValueMediaType.Text = "CDROM"
        ElseIf eMedia = SelviTor.NMSDVDNet.IDiscInfo.eMediaType.CDR Then
            lblValueMediaType.Text = "CD-R"
        ElseIf eMedia = SelviTor.NMSDVDNet.IDiscInfo.eMediaType.CDRW Then
            lblValueMediaType.Text = "CD-R/W"
        ElseIf eMedia = SelviTor.NMSDVDNet.IDiscInfo.eMediaType.DVDROM Then
            lblValueMediaType.Text = "DVD-ROM"
        ElseIf eMedia = SelviTor.NMSDVDNet.IDiscInfo.eMediaType.DVDRAM Then
            lblValueMediaType.Text = "DVD-RAM"
        ElseIf eMedia = SelviTor.NMSDVDNet.IDiscInfo.eMediaType.DVDR Then
            lblValueMediaType.Text = "DVD-R"
        ElseIf eMedia = SelviTor.NMSDVDNet.IDiscInfo.eMediaType.DVDRW Then
            lblValueMediaType.Text = "DVD-R/W"
        ElseIf eMedia = SelviTor.NMSDVDNet.IDiscInfo.eMediaType.DVDR_DL Then
            lblValueMediaType.Text = "DVD-R Dual Layer"
        ElseIf eMedia = SelviTor.NMSDVDNet.IDiscInfo.eMediaType.DVD_PLUS_RW Then
            lblValueMediaType.Text = "DVD+R/W"
        ElseIf eMedia = SelviTor.NMSDVDNet.IDiscInfo.eMediaType.DVD_PLUS_R Then
            lblValueMediaType.Text = "DVD+R"
        ElseIf eMedia = SelviTor.NMSDVDNet.IDiscInfo.eMediaType.DVD_PLUS_R_DL Then
            lblValueMediaType.Text = "DVD+R Dual Layer"
        ElseIf eMedia = SelviTor.NMSDVDNet.IDiscInfo.eMediaType.DVD_NO_CD Then
            lblValueMediaType.Text = "No Media"
        ElseIf eMedia = SelviTor.NMSDVDNet.IDiscInfo.eMediaType.BDR Then
            lblValueMediaType.Text = "BD-R(Blu-Ray)"
        ElseIf eMedia = SelviTor.NMSDVDNet.IDiscInfo.eMediaType.BDRE Then
            lblValueMediaType.Text = "BD-RE(Blu-Ray)"
        ElseIf eMedia = SelviTor.NMSDVDNet.IDiscInfo.eMediaType.BDROM Then
            lblValueMediaType.Text = "BD-ROM(Blu-Ray)"
        Else
            lblValueMediaType.Text = "Unknown"
        End If

        'status of session
        Select Case objDiskInfo.GetLastSessionStatus
            ' Any session status not listed here is shown as "Status Unknown.".
            Case SelviTor.NMSDVDNet.IDiscInfo.eSessionStatus.SESSION_EMPTY
                lblValueLastSessionStatus.Text = "Empty Session."
            Case SelviTor.NMSDVDNet.IDiscInfo.eSessionStatus.SESSION_INCOMPLETE
                lblValueLastSessionStatus.Text = "Incomplete Session."
            Case SelviTor.NMSDVDNet.IDiscInfo.eSessionStatus.SESSION_RESERVED
                lblValueLastSessionStatus.Text = "Reserved Session."
            Case SelviTor.NMSDVDNet.IDiscInfo.eSessionStatus.SESSION_COMPLETE
                lblValueLastSessionStatus.Text = "Complete Session."
            Case Else
                lblValueLastSessionStatus.Text = "Status Unknown."
        End Select

        'number of sessions
        lblValueSessions.Text = CStr(objDiskInfo.GetSessionCount)

        ' Shows the disc's open flag from IsOpen as "Yes" or "No".
        If objDiskInfo.IsOpen Then
            lblValueIsOpen.Text = "Yes"
        Else
            lblValueIsOpen.Text = "No"
        End If


        ' Each pair of calls reads the same figure with False and then True, which feed the
        ' physical and logical labels. Blocks are multiplied by 2048 bytes in Long arithmetic, so
        ' even the largest UInteger count fits. For example, 1000 blocks gives 2,048,000 bytes,
        ' and "{0:00000000}" pads the count to "00001000".
        intBlocks = mobjDevice.GetFreeSpaceBlocks(False)
        longBytes = intBlocks * CLng(2048)
        lblValuePhysicalFreeSpace.Text = ConvertBytesToMBString(longBytes) & String.Format(" ({0:00000000} Blocks)", intBlocks)
        intBlocks = mobjDevice.GetFreeSpaceBlocks(True)
        longBytes = intBlocks * CLng(2048)
        lblValueLogicalFreeSpace.Text = ConvertBytesToMBString(longBytes) & String.Format(" ({0:00000000} Blocks)", intBlocks)

        intBlocks = mobjDevice.GetUsedSpaceBlocks(False)
        longBytes = intBlocks * CLng(2048)
        lblValuePhysicalUsedSpace.Text = ConvertBytesToMBString(longBytes) & String.Format(" ({0:00000000} Blocks)", intBlocks)
        intBlocks = mobjDevice.GetUsedSpaceBlocks(True)
        longBytes = intBlocks * CLng(2048)
        lblValueLogicalUsedSpace.Text = ConvertBytesToMBString(longBytes) & String.Format(" ({0:00000000} Blocks)", intBlocks)

        intBlocks = mobjDevice.GetCapacityBlocks(False)
        longBytes = intBlocks * CLng(2048)
        lblValuePhysicalCapacity.Text = ConvertBytesToMBString(longBytes) & String.Format(" ({0:00000000} Blocks)", intBlocks)
        intBlocks = mobjDevice.GetCapacityBlocks(True)
        longBytes = intBlocks * CLng(2048)
        lblValueLogicalCapacity.Text = ConvertBytesToMBString(longBytes) & String.Format(" ({0:00000000} Blocks)", intBlocks)

        ' The track tree is built last, after every label has been filled.
        Call PopulateTrackInfo()

    End Sub


    ''' <summary>
    ''' Reads tracks 1 to GetLastTrackNumber into one reused TrackInfo and groups them under session
    ''' nodes below a single "DISC" root. Reading stops at the first track that cannot be read.
    ''' </summary>
    Private Sub PopulateTrackInfo()
        Dim objTrackInfo As New SelviTor.NMSDVDNet.TrackInfo
        Dim objTocObj As New SelviTor.NMSDVDNet.Toc
        Dim shtTrackNumber As Short
        Dim shtOldSession As Short
        Dim shtCurrSession As Short
        Dim strInfo As String
        Dim intTypes As Integer

        Dim objSessionInfo As New SelviTor.NMSDVDNet.SessionInfo

        ' Starting at 0 means a first track in session 1 differs from it and opens a session node.
        shtOldSession = 0
        shtCurrSession = 1


        ' Clearing first means a repeated call rebuilds the tree instead of adding a second copy.
        tvwDiscContent.Nodes.Clear()
        Dim objRoot As System.Windows.Forms.TreeNode
        objRoot = tvwDiscContent.Nodes.Add("DISC")
        Dim objSession As System.Windows.Forms.TreeNode = Nothing

        Dim objDisc As SelviTor.NMSDVDNet.IDiscInfo
        objDisc = mobjDevice.GetDiscInfo

        ' If the last track number is 0, the loop body never runs and only the "DISC" root
        ' appears.
        For shtTrackNumber = 1 To objDisc.GetLastTrackNumber
            If mobjDevice.ReadTrackInfo(objTrackInfo, shtTrackNumber) = True Then
                shtCurrSession = objTrackInfo.GetSessionNumber

                ' A session node is created only when a track's session differs from the previous
                ' track's. For tracks in sessions 1, 1, 2, "Session 01" holds tracks 1 and 2 and
                ' "Session 02" holds track 3. A session number that comes back after another one
                ' gets a second node with the same label.
                If shtOldSession <> shtCurrSession Then
                    shtOldSession = shtCurrSession
                    strInfo = String.Format("Session {0:00}", shtOldSession)
                    objSession = objRoot.Nodes.Add(strInfo)
                End If
                ' Builds text such as "Track 03 - LBA:00000150 Size:00002000(Data) ISO9660  JOLIET
                ' " for track 3 starting at 150 with 2000 blocks. There is no space before the
                ' type, and adjacent file-system tags leave double spaces.
                strInfo = "Track " & String.Format("{0:00}", shtTrackNumber)
                strInfo = strInfo & " - LBA:" & String.Format("{0:00000000}", objTrackInfo.GetStartLBA)
                strInfo = strInfo & " Size:" & String.Format("{0:00000000}", objTrackInfo.GetSizeBlocks)

                If objTrackInfo.IsAudio Then
                    strInfo = strInfo & "(Audio)"
                Else
                    strInfo = strInfo & "(Data)"
                    ' The volume types are bit flags tested one at a time with And, so a data
                    ' track can list more than one file system.
                    intTypes = mobjDevice.GetLogicalVolumeTypes(shtTrackNumber)
                    If intTypes And SelviTor.NMSDVDNet.IDevice.eLogicalVolumeTypes.ISO9660_VOLUME Then
                        strInfo = strInfo & " ISO9660 "
                    End If
                    If intTypes And SelviTor.NMSDVDNet.IDevice.eLogicalVolumeTypes.JOLIET_VOLUME Then
                        strInfo = strInfo & " JOLIET "
                    End If
                    If intTypes And SelviTor.NMSDVDNet.IDevice.eLogicalVolumeTypes.UDF_VOLUME Then
                        strInfo = strInfo & " UDF "
                    End If
                End If

                ' " Empty " is appended for blank tracks whether they are audio or data.
                If objTrackInfo.IsBlank Then
                    strInfo = strInfo & " Empty "
                End If

                ' A track whose session number is 0 matches the starting shtOldSession, so no
                ' session node is created for it and the track is not added to the tree.
                If Not objSession Is Nothing Then
                    objSession.Nodes.Add(strInfo)
                End If

            Else
                ' A failed read ends the walk, so later tracks are not listed even if they could
                ' have been read.
                Exit For
            End If
        Next


        If mobjDevice.ReadToc(objTocObj) = True Then
            Dim strCDDBID As String, shtTocTrack As Short
            strCDDBID = objTocObj.GetCDDBID
            For shtTocTrack = 1 To objTocObj.GetTrackCount
            Next

        End If


        If mobjDevice.ReadSessionInfo(objSessionInfo) = True Then
        End If

        ' Expands every node so all sessions and tracks are visible without clicking.
        tvwDiscContent.ExpandAll()


    End Sub

End Class
End Namespace

' Shows a dialog for editing the boot and ISO 9660 naming settings of an IDataImage.
' ShowBootOptions keeps the image, fills both combos with ValuePair items, copies the image's
' current settings into the controls and then shows the form modeless. OK writes the controls back
' through SetBootOptions and closes, Cancel closes without writing, and the Closed handler drops
' the image reference. The combo positions set in LoadCombos must match the index mapping in
' PopulateBootOptions and the ValuePair lookup in SetBootOptions. Option Strict Off lets IIf
' results, Val doubles and ValuePair values be assigned to the enum and numeric properties without
' casts.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports SelviTor.NMSDVDNet

Namespace NMSDVDNet.VBSamples.DataWriter
Partial Public Class frmBoot
	Inherits System.Windows.Forms.Form
	' objects that are passed in...
    Private mobjDataImage As IDataImage

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	
	''' <summary>
	''' The order matters: the combos must hold their items before PopulateBootOptions sets
	''' SelectedIndex, or an index such as 2 would be out of range. Show with an owner returns at
	''' once, so the caller is not blocked.
	''' </summary>
	Public Sub ShowBootOptions(ByVal objDataImage As IDataImage, ByVal frmParent As Form)
		'sets the move mobjDataImage;
		
		mobjDataImage = objDataImage
		
		'load the combos
		Call LoadCombos()
		
		'populate the UI with the object settings...
		Call PopulateBootOptions()
		
		'show the UI
		Me.Show(frmParent)
		
		
	End Sub
	
    Private Sub PopulateBootOptions()
        '**********************************************************************************************
        '* Procedure Name:     PopulateBootOptions                                                    *
        '* Purpose:                Updates the UI depending on the current state of the application   *
        '**********************************************************************************************
        Dim objBootOptions As IBootOptions

        'Check if the Disc image object supports booting
        chkEnableBootable.CheckState = IIf(mobjDataImage.IsBootable, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)

        'select the appropriate ISO level options:
        Select Case mobjDataImage.ISOLevel
            ' Indices 0 to 2 are the positions where LoadCombos inserts the three levels. A level
            ' outside these cases leaves the combo's selection unchanged, which is -1 on a fresh
            ' form.
            Case IDataImage.eISOLevel.ISOLevel1
                cboISOLevel.SelectedIndex = 0
            Case IDataImage.eISOLevel.ISOLevel2
                cboISOLevel.SelectedIndex = 1
            Case IDataImage.eISOLevel.ISO9660_1999
                cboISOLevel.SelectedIndex = 2
        End Select
        ' The check box is inverted. It is ticked when the image does not use the version
        ' delimiter, and SetBootOptions reverses this the same way.
        chkDisableISODelimiters.CheckState = IIf(mobjDataImage.UseVersionDelimiter, System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
        chkAllowLongJolietNames.CheckState = IIf(mobjDataImage.UseLongJolietNames, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)

        're-populate the UI:
        objBootOptions = mobjDataImage.GetBootOptions
        txtBootImageFile.Text = objBootOptions.BootFilePath
        ' Shown as hex without a prefix, so a value of 1984 appears as "7C0". SetBootOptions adds
        ' "&H" back when it parses the text.
        txtLoadSegment.Text = Hex(objBootOptions.LoadSegmentWord)
        txtSectors.Text = objBootOptions.SectorCount
        ' Tag keeps the raw enum value. Text is only replaced for the three listed platforms.
        txtPlatform.Tag = objBootOptions.BootPlatform
        Select Case objBootOptions.BootPlatform
            Case IBootOptions.eBootPlatform.MAC : txtPlatform.Text = "MAC"
            Case IBootOptions.eBootPlatform.PC80x86 : txtPlatform.Text = "80x86 PC"
            Case IBootOptions.eBootPlatform.POWER_PC : txtPlatform.Text = "POWER PC"
        End Select

        'select the appropriate emulation type:
        Select Case objBootOptions.MediaTypeEmulation
            ' Indices 0 to 4 follow the insertion order of cboEmulationType in LoadCombos.
            Case IBootOptions.eMediaTypeEmulation.Floppy1_20MB
                cboEmulationType.SelectedIndex = 0
            Case IBootOptions.eMediaTypeEmulation.Floppy1_44MB
                cboEmulationType.SelectedIndex = 1
            Case IBootOptions.eMediaTypeEmulation.Floppy2_88MB
                cboEmulationType.SelectedIndex = 2
            Case IBootOptions.eMediaTypeEmulation.HardDisc
                cboEmulationType.SelectedIndex = 3
            Case IBootOptions.eMediaTypeEmulation.NoEmulation
                cboEmulationType.SelectedIndex = 4
        End Select

        'clean up...
        objBootOptions = Nothing

    End Sub
	
	Private Sub SetBootOptions()
        '**********************************************************************************************
        '* Procedure Name:     SetBootOptions                                                         *
        '* Purpose:                Applies the settings in the UI to the disc image                   *
        '**********************************************************************************************
        Dim objValuePair As ValuePair
        Dim bisBootable As Boolean
        Dim objBO As IBootOptions


        'Update ISO level...
        objValuePair = cboISOLevel.Items.Item(cboISOLevel.SelectedIndex)
        ' This needs a selected ISO level, because index -1 cannot be read from Items. The
        ' ValuePair's Value is converted late into the ISOLevel enum.
        mobjDataImage.ISOLevel = objValuePair.Value
        mobjDataImage.UseVersionDelimiter = chkDisableISODelimiters.CheckState = System.Windows.Forms.CheckState.Unchecked
        mobjDataImage.UseLongJolietNames = chkAllowLongJolietNames.CheckState = System.Windows.Forms.CheckState.Checked

        'make sure the object is bootable...
        objBO = mobjDataImage.GetBootOptions
        bisBootable = chkEnableBootable.CheckState = System.Windows.Forms.CheckState.Checked

        With objBO
            .BootFilePath = Trim(txtBootImageFile.Text)
            ' Val("&H7C0") gives 1984. An empty box gives Val("&H"), which returns 0 instead of
            ' throwing.
            .LoadSegmentWord = Val("&H" & Trim(txtLoadSegment.Text))
            ' Val reads leading digits only, so "4x" gives 4 and non-numeric text gives 0.
            .SectorCount = Val(txtSectors.Text)

            '100% x86 support for now;
            .BootPlatform = IBootOptions.eBootPlatform.PC80x86

            ' This also needs an emulation selection, read by position just like the ISO level.
            objValuePair = cboEmulationType.Items.Item(cboEmulationType.SelectedIndex)
            .MediaTypeEmulation = objValuePair.Value

            'done, so we set back to the main interface
            If (mobjDataImage.SetBootable(bisBootable)) Then
                ' The Boolean returned by SetBootable decides which message is shown. The box
                ' title is the executing assembly's name.
                MsgBox("Boot options set!", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name)
            Else
                MsgBox("Boot options could not be set...Please check options!", MsgBoxStyle.Critical, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name)
            End If

        End With


        'clean up...
        objBO = Nothing


    End Sub
	
	Private Sub LoadCombos()
        '**********************************************************************************************
        '* Procedure Name:     LoadCombos                                                             *
        '* Purpose:            As above                                                               *
        '**********************************************************************************************

        With cboEmulationType
            ' Inserting at 0, 1, 2 and so on into an empty list simply appends in order. These
            ' positions are what the index mapping elsewhere relies on.
            .Items.Insert(0, New ValuePair("Floppy1_20MB", IBootOptions.eMediaTypeEmulation.Floppy1_20MB))
            .Items.Insert(1, New ValuePair("Floppy1_44MB", IBootOptions.eMediaTypeEmulation.Floppy1_44MB))
            .Items.Insert(2, New ValuePair("Floppy2_88MB", IBootOptions.eMediaTypeEmulation.Floppy2_88MB))
            .Items.Insert(3, New ValuePair("HardDisc", IBootOptions.eMediaTypeEmulation.HardDisc))
            .Items.Insert(4, New ValuePair("NoEmulation", IBootOptions.eMediaTypeEmulation.NoEmulation))


        End With


        With cboISOLevel
            .Items.Insert(0, New ValuePair("Level1 (8+3)", IDataImage.eISOLevel.ISOLevel1))
            .Items.Insert(1, New ValuePair("Level2 (31 max)", IDataImage.eISOLevel.ISOLevel2))
            .Items.Insert(2, New ValuePair("ISO9660::1999 (unrestricted)", IDataImage.eISOLevel.ISO9660_1999))
        End With
    End Sub

    Private Sub cmdBootFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBootFile.Click

        ' Any error from the dialog jumps to the empty handler, so the sub ends quietly and leaves
        ' the text box as it was.
        On Error GoTo ErrHandler

        'Dialog filter properties
        With OpenFileDialog1
            .Title = "Select Boot Image"
            .FileName = "Boot.img"
            .Filter = "Boot Image file (*.img)|*.img"
            .Multiselect = False
        End With

        ' A cancelled dialog keeps the existing boot file path.
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

        'Assigning selected file to the text field of boot image file location
        txtBootImageFile.Text = OpenFileDialog1.FileName

        ' This keeps the normal path from running into the handler label.
        Exit Sub
ErrHandler:
    End Sub

    ''' <summary>
    ''' This closes without calling SetBootOptions, so the image keeps its settings.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The form closes after applying the settings even when SetBootable reports failure. Only the
    ''' message box tells the two outcomes apart.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Call SetBootOptions()
        Me.Close()
    End Sub

    ''' <summary>
    ''' This releases the image reference once the form has closed. A later ShowBootOptions call
    ''' sets it again.
    ''' </summary>
    Private Sub frmBoot_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        mobjDataImage = Nothing
    End Sub
End Class
End Namespace

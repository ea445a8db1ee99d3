/*
 * Runs a Windows Forms window that builds a data disc image from dropped files and folders, then
 * writes it to a recorder or saves it as an ISO file. frmMain_Load creates the engine, lists the
 * writers and creates the data image and its file layout. Changes made through the layout come
 * back as FileLayout_ events that keep the folder tree in step. The tree nodes carry image paths
 * in Tag, and selecting one reloads the file list through EnumerateItems. A write or save copies
 * the control settings onto the image and starts the engine, and EnableControls(false) locks the
 * UI. Status events, marshalled to the UI thread through Invoke, update progress and unlock the UI
 * when the write ends.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using SelviTor.NMSDVDNet;
using SelviTor.Utilities;

namespace SelviTor.NMSDVDNet.CSSamples.DataWriter
{
	/// <summary>
	/// Summary description for frmMain.
	/// </summary>
	public class frmMain : System.Windows.Forms.Form
	{
		/// <summary>
		/// Designer-created controls. InitializeComponent builds them, and the write and save
		/// handlers read their values only when an operation starts.
		/// </summary>
		public System.Windows.Forms.MainMenu MainMenu1;
		public System.Windows.Forms.MenuItem mnuFile;
		public System.Windows.Forms.MenuItem mnuFileClear;
		public System.Windows.Forms.MenuItem mnuFileSep1;
		public System.Windows.Forms.MenuItem mnuFileRemoveFile;
		public System.Windows.Forms.MenuItem mnuFileSep2;
		public System.Windows.Forms.MenuItem mnuFileSep3;
		public System.Windows.Forms.MenuItem mnuFileExit;
		public System.Windows.Forms.MenuItem mnuDevice;
		public System.Windows.Forms.MenuItem mnuHelp;
		public System.Windows.Forms.MenuItem mnuHelpAbout;
		public System.Windows.Forms.ComboBox cboDevices;
		public System.Windows.Forms.ComboBox cboWriteSpeed;
		public System.Windows.Forms.Label lblImageFileTitle;
		public System.Windows.Forms.Label lblRecorder;
		public System.Windows.Forms.Label lblWriteSpeed;
		/// <summary>
		/// Icons by index: 0 for the root node, 1 and 2 for folder nodes (normal and selected), 3
		/// for file rows in the list view.
		/// </summary>
		internal System.Windows.Forms.ImageList ImageList1;
		internal System.Windows.Forms.ContextMenu cmLvwImageFiles;
		internal System.Windows.Forms.MenuItem lvmnuFileClear;
		internal System.Windows.Forms.MenuItem lvmnuFileRemoveFile;
		internal System.Windows.Forms.MenuItem lvmnuFileRenameFile;
		internal System.Windows.Forms.ContextMenu cmtvwFolders;
		internal System.Windows.Forms.MenuItem tvmnuFileClear;
		internal System.Windows.Forms.MenuItem tvmnuFileRemoveDir;
		internal System.Windows.Forms.MenuItem tvmnuFileRenameDir;
		public System.Windows.Forms.ToolTip ToolTip1;
		internal System.Windows.Forms.StatusBar sbrStatus;
		internal System.Windows.Forms.StatusBarPanel StatusBarPanel1;
		internal System.Windows.Forms.StatusBarPanel StatusBarPanel2;
		internal System.Windows.Forms.StatusBarPanel StatusBarPanel3;
		public System.Windows.Forms.Button btnCancel;
		public System.Windows.Forms.Button btnWriteDisc;
		/// <summary>
		/// Container that owns the main menu, image list and tooltip; Dispose releases it.
		/// </summary>
		private System.ComponentModel.IContainer components;
		public System.Windows.Forms.CheckBox chkUseFileDates;
		public System.Windows.Forms.CheckBox chkUseMode2XA;
		public System.Windows.Forms.CheckBox chkDiscAtOnce;
		public System.Windows.Forms.CheckBox chkAutoVerify;
		public System.Windows.Forms.CheckBox chkTestWrite;
		public System.Windows.Forms.CheckBox chkFinalizeDisc;
		public System.Windows.Forms.CheckBox chkCacheImage;
		public System.Windows.Forms.CheckBox chkBufferProtect;
		public System.Windows.Forms.MenuItem mnuFileRemoveFolder;
		public System.Windows.Forms.MenuItem mnuFileSaveISOImage;
		public System.Windows.Forms.MenuItem mnuFileWriteISODisc;
		public System.Windows.Forms.MenuItem mnuDeviceEject;
		public System.Windows.Forms.MenuItem mnuDeviceDiscInfo;
		public System.Windows.Forms.MenuItem mnuDeviceEraseDisc;
		private System.Windows.Forms.ComboBox cboVolumeType;
		internal System.Windows.Forms.Label lblVolumeID;
		internal System.Windows.Forms.TextBox txtVolumeID;
		internal System.Windows.Forms.Label lblVolumeType;
		private System.Windows.Forms.MenuItem mnuCloseTray;
		private System.Windows.Forms.MenuItem mnuImportLastSession;
		private System.Windows.Forms.MenuItem mnuFileSep4;
		private System.Windows.Forms.MenuItem mnuFileAddVideoLayout;
		private System.Windows.Forms.MenuItem mnuFileBootOptions;
		private System.Windows.Forms.Splitter splitter1;
		private System.Windows.Forms.Panel pnlTree;
		internal System.Windows.Forms.ListView lvwImageFiles;
		internal System.Windows.Forms.ColumnHeader chFilename;
		internal System.Windows.Forms.ColumnHeader chSize;
		internal System.Windows.Forms.ColumnHeader chDate;
		internal System.Windows.Forms.TreeView tvwFolders;
		private System.Windows.Forms.FolderBrowserDialog folderBrowserDialog1;
		internal ProgressBar prgTotal;

		/// <summary>
		/// This is written by EnableControls, and by frmMain_Load when the engine cannot start. It
		/// is false while a write or save is running, and frmMain_Closing then cancels the close.
		/// </summary>
		private bool _closeOK;
		/// <summary>
		/// Writer chosen in cboDevices, set by cboDevices_SelectedIndexChanged; it stays null when
		/// no writer is listed, and EnableControls keys the device menu and write button on it.
		/// </summary>
		private IDevice _device;
		/// <summary>
		/// Folder and file tree of _dataImage; adds, removes and renames go through it and report
		/// back as the FileLayout_ events handled below.
		/// </summary>
		private IFileLayout _fileLayout;
		/// <summary>
		/// Created and initialized in frmMain_Load; it supplies the devices and the data image.
		/// </summary>
		private DVDEngine _dvdEngine;
		/// <summary>
		/// The image being built; the write options are copied onto it from the controls just
		/// before each write or save.
		/// </summary>
		private IDataImage _dataImage;

		/// <summary>
		/// Only builds the controls; the engine and image are created later in frmMain_Load.
		/// </summary>
		public frmMain()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// The container holds the designer components that were created with it, such as
				// the menu, image list and tooltip.
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Designer code that creates every control, sets the layout and wires the events. The tree
		/// starts with a single untagged placeholder node; ResetImage replaces it during load with
		/// a root whose Tag is the root image path.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMain));
			System.Windows.Forms.TreeNode treeNode1 = new System.Windows.Forms.TreeNode("\\", 0, 0);
			this.MainMenu1 = new System.Windows.Forms.MainMenu(this.components);
			this.mnuFile = new System.Windows.Forms.MenuItem();
			this.mnuFileClear = new System.Windows.Forms.MenuItem();
			this.mnuFileSep1 = new System.Windows.Forms.MenuItem();
			this.mnuFileRemoveFolder = new System.Windows.Forms.MenuItem();
			this.mnuFileRemoveFile = new System.Windows.Forms.MenuItem();
			this.mnuFileSep2 = new System.Windows.Forms.MenuItem();
			this.mnuFileSaveISOImage = new System.Windows.Forms.MenuItem();
			this.mnuFileWriteISODisc = new System.Windows.Forms.MenuItem();
			this.mnuFileSep4 = new System.Windows.Forms.MenuItem();
			this.mnuFileAddVideoLayout = new System.Windows.Forms.MenuItem();
			this.mnuFileBootOptions = new System.Windows.Forms.MenuItem();
			this.mnuImportLastSession = new System.Windows.Forms.MenuItem();
			this.mnuFileSep3 = new System.Windows.Forms.MenuItem();
			this.mnuFileExit = new System.Windows.Forms.MenuItem();
			this.mnuDevice = new System.Windows.Forms.MenuItem();
			this.mnuDeviceEject = new System.Windows.Forms.MenuItem();
			this.mnuCloseTray = new System.Windows.Forms.MenuItem();
			this.mnuDeviceDiscInfo = new System.Windows.Forms.MenuItem();
			this.mnuDeviceEraseDisc = new System.Windows.Forms.MenuItem();
			this.mnuHelp = new System.Windows.Forms.MenuItem();
			this.mnuHelpAbout = new System.Windows.Forms.MenuItem();
			this.cboDevices = new System.Windows.Forms.ComboBox();
			this.cboWriteSpeed = new System.Windows.Forms.ComboBox();
			this.lblImageFileTitle = new System.Windows.Forms.Label();
			this.lblRecorder = new System.Windows.Forms.Label();
			this.lblWriteSpeed = new System.Windows.Forms.Label();
			this.ImageList1 = new System.Windows.Forms.ImageList(this.components);
			this.cmLvwImageFiles = new System.Windows.Forms.ContextMenu();
			this.lvmnuFileClear = new System.Windows.Forms.MenuItem();
			this.lvmnuFileRemoveFile = new System.Windows.Forms.MenuItem();
			this.lvmnuFileRenameFile = new System.Windows.Forms.MenuItem();
			this.cmtvwFolders = new System.Windows.Forms.ContextMenu();
			this.tvmnuFileClear = new System.Windows.Forms.MenuItem();
			this.tvmnuFileRemoveDir = new System.Windows.Forms.MenuItem();
			this.tvmnuFileRenameDir = new System.Windows.Forms.MenuItem();
			this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.sbrStatus = new System.Windows.Forms.StatusBar();
			this.StatusBarPanel1 = new System.Windows.Forms.StatusBarPanel();
			this.StatusBarPanel2 = new System.Windows.Forms.StatusBarPanel();
			this.StatusBarPanel3 = new System.Windows.Forms.StatusBarPanel();
			this.prgTotal = new System.Windows.Forms.ProgressBar();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnWriteDisc = new System.Windows.Forms.Button();
			this.chkUseFileDates = new System.Windows.Forms.CheckBox();
			this.chkUseMode2XA = new System.Windows.Forms.CheckBox();
			this.chkDiscAtOnce = new System.Windows.Forms.CheckBox();
			this.chkAutoVerify = new System.Windows.Forms.CheckBox();
			this.chkTestWrite = new System.Windows.Forms.CheckBox();
			this.chkFinalizeDisc = new System.Windows.Forms.CheckBox();
			this.chkCacheImage = new System.Windows.Forms.CheckBox();
			this.chkBufferProtect = new System.Windows.Forms.CheckBox();
			this.cboVolumeType = new System.Windows.Forms.ComboBox();
			this.lblVolumeID = new System.Windows.Forms.Label();
			this.txtVolumeID = new System.Windows.Forms.TextBox();
			this.lblVolumeType = new System.Windows.Forms.Label();
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.pnlTree = new System.Windows.Forms.Panel();
			this.lvwImageFiles = new System.Windows.Forms.ListView();
			this.chFilename = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
			this.chSize = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
			this.chDate = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
			this.tvwFolders = new System.Windows.Forms.TreeView();
			this.folderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
			((System.ComponentModel.ISupportInitialize)(this.StatusBarPanel1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.StatusBarPanel2)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.StatusBarPanel3)).BeginInit();
			this.pnlTree.SuspendLayout();
			this.SuspendLayout();
			// 
			// MainMenu1
			// 
			this.MainMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuFile,
            this.mnuDevice,
            this.mnuHelp});
			// 
			// mnuFile
			// 
			this.mnuFile.Index = 0;
			this.mnuFile.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuFileClear,
            this.mnuFileSep1,
            this.mnuFileRemoveFolder,
            this.mnuFileRemoveFile,
            this.mnuFileSep2,
            this.mnuFileSaveISOImage,
            this.mnuFileWriteISODisc,
            this.mnuFileSep4,
            this.mnuFileAddVideoLayout,
            this.mnuFileBootOptions,
            this.mnuImportLastSession,
            this.mnuFileSep3,
            this.mnuFileExit});
			this.mnuFile.Text = "&File";
			// 
			// mnuFileClear
			// 
			this.mnuFileClear.Index = 0;
			this.mnuFileClear.Shortcut = System.Windows.Forms.Shortcut.CtrlC;
			this.mnuFileClear.Text = "Clear Image";
			this.mnuFileClear.Click += new System.EventHandler(this.mnuFileClear_Click);
			// 
			// mnuFileSep1
			// 
			this.mnuFileSep1.Index = 1;
			this.mnuFileSep1.Text = "-";
			// 
			// mnuFileRemoveFolder
			// 
			this.mnuFileRemoveFolder.Index = 2;
			this.mnuFileRemoveFolder.Text = "Remove Directory";
			this.mnuFileRemoveFolder.Click += new System.EventHandler(this.mnuFileRemoveDir_Click);
			// 
			// mnuFileRemoveFile
			// 
			this.mnuFileRemoveFile.Index = 3;
			this.mnuFileRemoveFile.Text = "Remove File";
			this.mnuFileRemoveFile.Click += new System.EventHandler(this.mnuFileRemoveFile_Click);
			// 
			// mnuFileSep2
			// 
			this.mnuFileSep2.Index = 4;
			this.mnuFileSep2.Text = "-";
			// 
			// mnuFileSaveISOImage
			// 
			this.mnuFileSaveISOImage.Index = 5;
			this.mnuFileSaveISOImage.Text = "&Save Image as ISO File...";
			this.mnuFileSaveISOImage.Click += new System.EventHandler(this.mnuFileSaveImageAsISO_Click);
			// 
			// mnuFileWriteISODisc
			// 
			this.mnuFileWriteISODisc.Index = 6;
			this.mnuFileWriteISODisc.Text = "&Write Disc from ISO File...";
			this.mnuFileWriteISODisc.Click += new System.EventHandler(this.mnuFileWriteDiscFromISO_Click);
			// 
			// mnuFileSep4
			// 
			this.mnuFileSep4.Index = 7;
			this.mnuFileSep4.Text = "-";
			// 
			// mnuFileAddVideoLayout
			// 
			this.mnuFileAddVideoLayout.Index = 8;
			this.mnuFileAddVideoLayout.Text = "Add DVD-Video Layout...";
			this.mnuFileAddVideoLayout.Click += new System.EventHandler(this.mnuFileAddVideoLayout_Click);
			// 
			// mnuFileBootOptions
			// 
			this.mnuFileBootOptions.Index = 9;
			this.mnuFileBootOptions.Text = "Boot Options...";
			this.mnuFileBootOptions.Click += new System.EventHandler(this.mnuFileBootOptions_Click);
			// 
			// mnuImportLastSession
			// 
			this.mnuImportLastSession.Index = 10;
			this.mnuImportLastSession.Text = "Import Last Sessioin";
			this.mnuImportLastSession.Click += new System.EventHandler(this.mnuFileImportLastSession_Click);
			// 
			// mnuFileSep3
			// 
			this.mnuFileSep3.Index = 11;
			this.mnuFileSep3.Text = "-";
			// 
			// mnuFileExit
			// 
			this.mnuFileExit.Index = 12;
			this.mnuFileExit.Shortcut = System.Windows.Forms.Shortcut.AltF4;
			this.mnuFileExit.Text = "Exit";
			this.mnuFileExit.Click += new System.EventHandler(this.mnuFileExit_Click);
			// 
			// mnuDevice
			// 
			this.mnuDevice.Index = 1;
			this.mnuDevice.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuDeviceEject,
            this.mnuCloseTray,
            this.mnuDeviceDiscInfo,
            this.mnuDeviceEraseDisc});
			this.mnuDevice.Text = "Device";
			// 
			// mnuDeviceEject
			// 
			this.mnuDeviceEject.Index = 0;
			this.mnuDeviceEject.Shortcut = System.Windows.Forms.Shortcut.CtrlJ;
			this.mnuDeviceEject.Text = "Eject";
			this.mnuDeviceEject.Click += new System.EventHandler(this.mnuDeviceEject_Click);
			// 
			// mnuCloseTray
			// 
			this.mnuCloseTray.Index = 1;
			this.mnuCloseTray.Text = "Close Tray";
			this.mnuCloseTray.Click += new System.EventHandler(this.mnuDeviceCloseTray_Click);
			// 
			// mnuDeviceDiscInfo
			// 
			this.mnuDeviceDiscInfo.Index = 2;
			this.mnuDeviceDiscInfo.Text = "Disc Information...";
			this.mnuDeviceDiscInfo.Click += new System.EventHandler(this.mnuDeviceDiscInfo_Click);
			// 
			// mnuDeviceEraseDisc
			// 
			this.mnuDeviceEraseDisc.Index = 3;
			this.mnuDeviceEraseDisc.Text = "Erase Disc...";
			this.mnuDeviceEraseDisc.Click += new System.EventHandler(this.mnuDeviceEraseDisc_Click);
			// 
			// mnuHelp
			// 
			this.mnuHelp.Index = 2;
			this.mnuHelp.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuHelpAbout});
			this.mnuHelp.Text = "&Help";
			// 
			// mnuHelpAbout
			// 
			this.mnuHelpAbout.Index = 0;
			this.mnuHelpAbout.Text = "About";
			// 
			// cboDevices
			// 
			this.cboDevices.BackColor = System.Drawing.SystemColors.Window;
			this.cboDevices.Cursor = System.Windows.Forms.Cursors.Default;
			this.cboDevices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboDevices.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.cboDevices.ForeColor = System.Drawing.SystemColors.WindowText;
			this.cboDevices.Location = new System.Drawing.Point(56, 3);
			this.cboDevices.Name = "cboDevices";
			this.cboDevices.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.cboDevices.Size = new System.Drawing.Size(288, 21);
			this.cboDevices.TabIndex = 15;
			this.cboDevices.SelectedIndexChanged += new System.EventHandler(this.cboDevices_SelectedIndexChanged);
			// 
			// cboWriteSpeed
			// 
			this.cboWriteSpeed.BackColor = System.Drawing.SystemColors.Window;
			this.cboWriteSpeed.Cursor = System.Windows.Forms.Cursors.Default;
			this.cboWriteSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboWriteSpeed.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.cboWriteSpeed.ForeColor = System.Drawing.SystemColors.WindowText;
			this.cboWriteSpeed.Location = new System.Drawing.Point(434, 3);
			this.cboWriteSpeed.Name = "cboWriteSpeed";
			this.cboWriteSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.cboWriteSpeed.Size = new System.Drawing.Size(92, 21);
			this.cboWriteSpeed.TabIndex = 13;
			// 
			// lblImageFileTitle
			// 
			this.lblImageFileTitle.BackColor = System.Drawing.SystemColors.Control;
			this.lblImageFileTitle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.lblImageFileTitle.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblImageFileTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.lblImageFileTitle.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblImageFileTitle.Location = new System.Drawing.Point(7, 31);
			this.lblImageFileTitle.Name = "lblImageFileTitle";
			this.lblImageFileTitle.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblImageFileTitle.Size = new System.Drawing.Size(536, 18);
			this.lblImageFileTitle.TabIndex = 17;
			this.lblImageFileTitle.Text = "Image Files - Drag and Drop Files or Folders";
			this.lblImageFileTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// lblRecorder
			// 
			this.lblRecorder.BackColor = System.Drawing.SystemColors.Control;
			this.lblRecorder.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblRecorder.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.lblRecorder.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblRecorder.Location = new System.Drawing.Point(6, 6);
			this.lblRecorder.Name = "lblRecorder";
			this.lblRecorder.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblRecorder.Size = new System.Drawing.Size(46, 15);
			this.lblRecorder.TabIndex = 16;
			this.lblRecorder.Text = "Devices:";
			this.lblRecorder.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// lblWriteSpeed
			// 
			this.lblWriteSpeed.BackColor = System.Drawing.SystemColors.Control;
			this.lblWriteSpeed.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblWriteSpeed.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.lblWriteSpeed.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblWriteSpeed.Location = new System.Drawing.Point(349, 5);
			this.lblWriteSpeed.Name = "lblWriteSpeed";
			this.lblWriteSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblWriteSpeed.Size = new System.Drawing.Size(80, 17);
			this.lblWriteSpeed.TabIndex = 14;
			this.lblWriteSpeed.Text = "Write Speed:";
			this.lblWriteSpeed.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// ImageList1
			// 
			this.ImageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ImageList1.ImageStream")));
			this.ImageList1.TransparentColor = System.Drawing.Color.Transparent;
			this.ImageList1.Images.SetKeyName(0, "");
			this.ImageList1.Images.SetKeyName(1, "");
			this.ImageList1.Images.SetKeyName(2, "");
			this.ImageList1.Images.SetKeyName(3, "");
			// 
			// cmLvwImageFiles
			// 
			this.cmLvwImageFiles.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.lvmnuFileClear,
            this.lvmnuFileRemoveFile,
            this.lvmnuFileRenameFile});
			// 
			// lvmnuFileClear
			// 
			this.lvmnuFileClear.Index = 0;
			this.lvmnuFileClear.Shortcut = System.Windows.Forms.Shortcut.CtrlC;
			this.lvmnuFileClear.Text = "Clear All Items";
			// 
			// lvmnuFileRemoveFile
			// 
			this.lvmnuFileRemoveFile.Index = 1;
			this.lvmnuFileRemoveFile.Text = "Remove File";
			// 
			// lvmnuFileRenameFile
			// 
			this.lvmnuFileRenameFile.Index = 2;
			this.lvmnuFileRenameFile.Text = "Rename File";
			// 
			// tvmnuFileClear
			// 
			this.tvmnuFileClear.Index = -1;
			this.tvmnuFileClear.Text = "";
			// 
			// tvmnuFileRemoveDir
			// 
			this.tvmnuFileRemoveDir.Index = -1;
			this.tvmnuFileRemoveDir.Text = "";
			// 
			// tvmnuFileRenameDir
			// 
			this.tvmnuFileRenameDir.Index = -1;
			this.tvmnuFileRenameDir.Text = "";
			// 
			// sbrStatus
			// 
			this.sbrStatus.AccessibleRole = System.Windows.Forms.AccessibleRole.TitleBar;
			this.sbrStatus.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.sbrStatus.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.sbrStatus.Location = new System.Drawing.Point(0, 367);
			this.sbrStatus.Name = "sbrStatus";
			this.sbrStatus.Panels.AddRange(new System.Windows.Forms.StatusBarPanel[] {
            this.StatusBarPanel1,
            this.StatusBarPanel2,
            this.StatusBarPanel3});
			this.sbrStatus.ShowPanels = true;
			this.sbrStatus.Size = new System.Drawing.Size(546, 20);
			this.sbrStatus.SizingGrip = false;
			this.sbrStatus.TabIndex = 130;
			// 
			// StatusBarPanel1
			// 
			this.StatusBarPanel1.Name = "StatusBarPanel1";
			this.StatusBarPanel1.Width = 300;
			// 
			// StatusBarPanel2
			// 
			this.StatusBarPanel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring;
			this.StatusBarPanel2.Name = "StatusBarPanel2";
			this.StatusBarPanel2.Width = 116;
			// 
			// StatusBarPanel3
			// 
			this.StatusBarPanel3.Name = "StatusBarPanel3";
			this.StatusBarPanel3.Width = 130;
			// 
			// prgTotal
			// 
			this.prgTotal.Location = new System.Drawing.Point(248, 341);
			this.prgTotal.Name = "prgTotal";
			this.prgTotal.Size = new System.Drawing.Size(288, 22);
			this.prgTotal.TabIndex = 129;
			// 
			// btnCancel
			// 
			this.btnCancel.BackColor = System.Drawing.SystemColors.Control;
			this.btnCancel.Cursor = System.Windows.Forms.Cursors.Default;
			this.btnCancel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.btnCancel.Location = new System.Drawing.Point(112, 339);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.btnCancel.Size = new System.Drawing.Size(100, 25);
			this.btnCancel.TabIndex = 126;
			this.btnCancel.Text = "&Cancel";
			this.btnCancel.UseVisualStyleBackColor = false;
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// btnWriteDisc
			// 
			this.btnWriteDisc.BackColor = System.Drawing.SystemColors.Control;
			this.btnWriteDisc.Cursor = System.Windows.Forms.Cursors.Default;
			this.btnWriteDisc.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.btnWriteDisc.ForeColor = System.Drawing.SystemColors.ControlText;
			this.btnWriteDisc.Location = new System.Drawing.Point(8, 339);
			this.btnWriteDisc.Name = "btnWriteDisc";
			this.btnWriteDisc.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.btnWriteDisc.Size = new System.Drawing.Size(100, 25);
			this.btnWriteDisc.TabIndex = 125;
			this.btnWriteDisc.Text = "&Write Disc";
			this.btnWriteDisc.UseVisualStyleBackColor = false;
			this.btnWriteDisc.Click += new System.EventHandler(this.btnWriteDisc_Click);
			// 
			// chkUseFileDates
			// 
			this.chkUseFileDates.BackColor = System.Drawing.SystemColors.Control;
			this.chkUseFileDates.Cursor = System.Windows.Forms.Cursors.Default;
			this.chkUseFileDates.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.chkUseFileDates.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkUseFileDates.Location = new System.Drawing.Point(416, 283);
			this.chkUseFileDates.Name = "chkUseFileDates";
			this.chkUseFileDates.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.chkUseFileDates.Size = new System.Drawing.Size(128, 16);
			this.chkUseFileDates.TabIndex = 27;
			this.chkUseFileDates.Text = "Use File Dates";
			this.chkUseFileDates.UseVisualStyleBackColor = false;
			this.chkUseFileDates.CheckedChanged += new System.EventHandler(this.chkUseFileDates_CheckedChanged);
			// 
			// chkUseMode2XA
			// 
			this.chkUseMode2XA.BackColor = System.Drawing.SystemColors.Control;
			this.chkUseMode2XA.Cursor = System.Windows.Forms.Cursors.Default;
			this.chkUseMode2XA.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.chkUseMode2XA.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkUseMode2XA.Location = new System.Drawing.Point(416, 264);
			this.chkUseMode2XA.Name = "chkUseMode2XA";
			this.chkUseMode2XA.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.chkUseMode2XA.Size = new System.Drawing.Size(128, 16);
			this.chkUseMode2XA.TabIndex = 23;
			this.chkUseMode2XA.Text = "Mode2XA (CD Only)";
			this.chkUseMode2XA.UseVisualStyleBackColor = false;
			// 
			// chkDiscAtOnce
			// 
			this.chkDiscAtOnce.BackColor = System.Drawing.SystemColors.Control;
			this.chkDiscAtOnce.Cursor = System.Windows.Forms.Cursors.Default;
			this.chkDiscAtOnce.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.chkDiscAtOnce.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkDiscAtOnce.Location = new System.Drawing.Point(416, 321);
			this.chkDiscAtOnce.Name = "chkDiscAtOnce";
			this.chkDiscAtOnce.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.chkDiscAtOnce.Size = new System.Drawing.Size(128, 16);
			this.chkDiscAtOnce.TabIndex = 140;
			this.chkDiscAtOnce.Text = "Disc-at-Once";
			this.chkDiscAtOnce.UseVisualStyleBackColor = false;
			// 
			// chkAutoVerify
			// 
			this.chkAutoVerify.BackColor = System.Drawing.SystemColors.Control;
			this.chkAutoVerify.Cursor = System.Windows.Forms.Cursors.Default;
			this.chkAutoVerify.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.chkAutoVerify.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkAutoVerify.Location = new System.Drawing.Point(416, 302);
			this.chkAutoVerify.Name = "chkAutoVerify";
			this.chkAutoVerify.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.chkAutoVerify.Size = new System.Drawing.Size(128, 16);
			this.chkAutoVerify.TabIndex = 139;
			this.chkAutoVerify.Text = "Auto-Verify Data";
			this.chkAutoVerify.UseVisualStyleBackColor = false;
			// 
			// chkTestWrite
			// 
			this.chkTestWrite.BackColor = System.Drawing.SystemColors.Control;
			this.chkTestWrite.Cursor = System.Windows.Forms.Cursors.Default;
			this.chkTestWrite.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.chkTestWrite.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkTestWrite.Location = new System.Drawing.Point(281, 302);
			this.chkTestWrite.Name = "chkTestWrite";
			this.chkTestWrite.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.chkTestWrite.Size = new System.Drawing.Size(136, 16);
			this.chkTestWrite.TabIndex = 138;
			this.chkTestWrite.Text = "Test Write";
			this.chkTestWrite.UseVisualStyleBackColor = false;
			// 
			// chkFinalizeDisc
			// 
			this.chkFinalizeDisc.BackColor = System.Drawing.SystemColors.Control;
			this.chkFinalizeDisc.Cursor = System.Windows.Forms.Cursors.Default;
			this.chkFinalizeDisc.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.chkFinalizeDisc.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkFinalizeDisc.Location = new System.Drawing.Point(281, 283);
			this.chkFinalizeDisc.Name = "chkFinalizeDisc";
			this.chkFinalizeDisc.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.chkFinalizeDisc.Size = new System.Drawing.Size(136, 16);
			this.chkFinalizeDisc.TabIndex = 137;
			this.chkFinalizeDisc.Text = "Finalize Disc";
			this.chkFinalizeDisc.UseVisualStyleBackColor = false;
			// 
			// chkCacheImage
			// 
			this.chkCacheImage.BackColor = System.Drawing.SystemColors.Control;
			this.chkCacheImage.Cursor = System.Windows.Forms.Cursors.Default;
			this.chkCacheImage.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.chkCacheImage.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkCacheImage.Location = new System.Drawing.Point(281, 264);
			this.chkCacheImage.Name = "chkCacheImage";
			this.chkCacheImage.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.chkCacheImage.Size = new System.Drawing.Size(136, 16);
			this.chkCacheImage.TabIndex = 136;
			this.chkCacheImage.Text = "Cache Image";
			this.chkCacheImage.UseVisualStyleBackColor = false;
			// 
			// chkBufferProtect
			// 
			this.chkBufferProtect.BackColor = System.Drawing.SystemColors.Control;
			this.chkBufferProtect.Checked = true;
			this.chkBufferProtect.CheckState = System.Windows.Forms.CheckState.Checked;
			this.chkBufferProtect.Cursor = System.Windows.Forms.Cursors.Default;
			this.chkBufferProtect.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.chkBufferProtect.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkBufferProtect.Location = new System.Drawing.Point(281, 321);
			this.chkBufferProtect.Name = "chkBufferProtect";
			this.chkBufferProtect.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.chkBufferProtect.Size = new System.Drawing.Size(136, 16);
			this.chkBufferProtect.TabIndex = 135;
			this.chkBufferProtect.Text = "Use Buffer Protection";
			this.chkBufferProtect.UseVisualStyleBackColor = false;
			// 
			// cboVolumeType
			// 
			this.cboVolumeType.BackColor = System.Drawing.SystemColors.Window;
			this.cboVolumeType.Cursor = System.Windows.Forms.Cursors.Default;
			this.cboVolumeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboVolumeType.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.cboVolumeType.ForeColor = System.Drawing.SystemColors.WindowText;
			this.cboVolumeType.ItemHeight = 13;
			this.cboVolumeType.Location = new System.Drawing.Point(83, 296);
			this.cboVolumeType.Name = "cboVolumeType";
			this.cboVolumeType.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.cboVolumeType.Size = new System.Drawing.Size(189, 21);
			this.cboVolumeType.TabIndex = 143;
			// 
			// lblVolumeID
			// 
			this.lblVolumeID.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.lblVolumeID.Location = new System.Drawing.Point(3, 264);
			this.lblVolumeID.Name = "lblVolumeID";
			this.lblVolumeID.Size = new System.Drawing.Size(80, 16);
			this.lblVolumeID.TabIndex = 142;
			this.lblVolumeID.Text = "Volume ID:";
			this.lblVolumeID.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// txtVolumeID
			// 
			this.txtVolumeID.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.txtVolumeID.Location = new System.Drawing.Point(83, 264);
			this.txtVolumeID.Name = "txtVolumeID";
			this.txtVolumeID.Size = new System.Drawing.Size(189, 20);
			this.txtVolumeID.TabIndex = 141;
			this.txtVolumeID.TextChanged += new System.EventHandler(this.txtVolumeID_TextChanged);
			// 
			// lblVolumeType
			// 
			this.lblVolumeType.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.lblVolumeType.Location = new System.Drawing.Point(3, 296);
			this.lblVolumeType.Name = "lblVolumeType";
			this.lblVolumeType.Size = new System.Drawing.Size(80, 16);
			this.lblVolumeType.TabIndex = 144;
			this.lblVolumeType.Text = "Volume Type:";
			this.lblVolumeType.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// splitter1
			// 
			this.splitter1.Location = new System.Drawing.Point(0, 0);
			this.splitter1.Name = "splitter1";
			this.splitter1.Size = new System.Drawing.Size(3, 200);
			this.splitter1.TabIndex = 24;
			this.splitter1.TabStop = false;
			// 
			// pnlTree
			// 
			this.pnlTree.Controls.Add(this.lvwImageFiles);
			this.pnlTree.Controls.Add(this.tvwFolders);
			this.pnlTree.Controls.Add(this.splitter1);
			this.pnlTree.Location = new System.Drawing.Point(4, 53);
			this.pnlTree.Name = "pnlTree";
			this.pnlTree.Size = new System.Drawing.Size(539, 200);
			this.pnlTree.TabIndex = 18;
			// 
			// lvwImageFiles
			// 
			this.lvwImageFiles.AllowDrop = true;
			this.lvwImageFiles.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.chFilename,
            this.chSize,
            this.chDate});
			this.lvwImageFiles.Dock = System.Windows.Forms.DockStyle.Fill;
			this.lvwImageFiles.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.lvwImageFiles.FullRowSelect = true;
			this.lvwImageFiles.LabelEdit = true;
			this.lvwImageFiles.Location = new System.Drawing.Point(184, 0);
			this.lvwImageFiles.MultiSelect = false;
			this.lvwImageFiles.Name = "lvwImageFiles";
			this.lvwImageFiles.Size = new System.Drawing.Size(355, 200);
			this.lvwImageFiles.TabIndex = 25;
			this.lvwImageFiles.UseCompatibleStateImageBehavior = false;
			this.lvwImageFiles.View = System.Windows.Forms.View.Details;
			this.lvwImageFiles.DragEnter += new System.Windows.Forms.DragEventHandler(this.lvwImageFiles_DragEnter);
			this.lvwImageFiles.DragDrop += new System.Windows.Forms.DragEventHandler(this.lvwImageFiles_DragDrop);
			this.lvwImageFiles.AfterLabelEdit += new System.Windows.Forms.LabelEditEventHandler(this.lvwImageFiles_AfterLabelEdit);
			// 
			// chFilename
			// 
			this.chFilename.Text = "Filename";
			this.chFilename.Width = 151;
			// 
			// chSize
			// 
			this.chSize.Text = "Size";
			this.chSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			this.chSize.Width = 104;
			// 
			// chDate
			// 
			this.chDate.Text = "Date";
			this.chDate.Width = 77;
			// 
			// tvwFolders
			// 
			this.tvwFolders.AllowDrop = true;
			this.tvwFolders.Dock = System.Windows.Forms.DockStyle.Left;
			this.tvwFolders.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.tvwFolders.ImageIndex = 0;
			this.tvwFolders.ImageList = this.ImageList1;
			this.tvwFolders.Location = new System.Drawing.Point(3, 0);
			this.tvwFolders.Name = "tvwFolders";
			treeNode1.ImageIndex = 0;
			treeNode1.Name = "";
			treeNode1.SelectedImageIndex = 0;
			treeNode1.Text = "\\";
			this.tvwFolders.Nodes.AddRange(new System.Windows.Forms.TreeNode[] {
            treeNode1});
			this.tvwFolders.SelectedImageIndex = 0;
			this.tvwFolders.ShowRootLines = false;
			this.tvwFolders.Size = new System.Drawing.Size(181, 200);
			this.tvwFolders.TabIndex = 23;
			this.tvwFolders.DragDrop += new System.Windows.Forms.DragEventHandler(this.tvwFolders_DragDrop);
			this.tvwFolders.LabelEdit = true;
			this.tvwFolders.AfterLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.tvwFolders_AfterLabelEdit);
			this.tvwFolders.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.tvwFolders_AfterSelect);
			this.tvwFolders.DragEnter += new System.Windows.Forms.DragEventHandler(this.tvwFolders_DragEnter);
			this.tvwFolders.MouseDown += new System.Windows.Forms.MouseEventHandler(this.tvwFolders_MouseDown);
			// 
			// frmMain
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(546, 387);
			this.Controls.Add(this.prgTotal);
			this.Controls.Add(this.cboVolumeType);
			this.Controls.Add(this.txtVolumeID);
			this.Controls.Add(this.chkBufferProtect);
			this.Controls.Add(this.chkDiscAtOnce);
			this.Controls.Add(this.chkAutoVerify);
			this.Controls.Add(this.chkUseFileDates);
			this.Controls.Add(this.chkUseMode2XA);
			this.Controls.Add(this.sbrStatus);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnWriteDisc);
			this.Controls.Add(this.pnlTree);
			this.Controls.Add(this.cboDevices);
			this.Controls.Add(this.cboWriteSpeed);
			this.Controls.Add(this.lblImageFileTitle);
			this.Controls.Add(this.lblRecorder);
			this.Controls.Add(this.lblWriteSpeed);
			this.Controls.Add(this.chkTestWrite);
			this.Controls.Add(this.chkFinalizeDisc);
			this.Controls.Add(this.chkCacheImage);
			this.Controls.Add(this.lblVolumeType);
			this.Controls.Add(this.lblVolumeID);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.Menu = this.MainMenu1;
			this.Name = "frmMain";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "DataWriter";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.frmMain_Closing);
			this.Load += new System.EventHandler(this.frmMain_Load);
			((System.ComponentModel.ISupportInitialize)(this.StatusBarPanel1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.StatusBarPanel2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.StatusBarPanel3)).EndInit();
			this.pnlTree.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		/// <summary>
		/// Windows Forms, with its dialogs and drag and drop, needs a single-threaded apartment on
		/// the UI thread.
		/// </summary>
		[STAThread]
		static void Main() 
		{
			Application.Run(new frmMain());
		}

		/// <summary>
		/// Called once in frmMain_Load after _dataImage exists and before the first _fileLayout
		/// call, so layout changes from then on reach the tree and list handlers.
		/// </summary>
		private void AssignDelegateHandlers()
		{				
			_dataImage.OnWriteStatusEvent += new OnWriteStatusEventHandler(this.OnWriteStatusHandler);
			_dataImage.OnWriteErrorEvent += new OnWriteErrorEventHandler(this.OnWriteErrorHandler);
			_dataImage.OnTrackFileWarningEvent += new OnTrackFileWarningEventHandler(this.OnTrackFileWarningHandler);
			_dataImage.OnTrackFileStatusEvent += new OnTrackFileStatusEventHandler(this.OnTrackFileStatusHandler);
			_dataImage.FileLayout_OnLayoutResetEvent += new FileLayout_OnLayoutResetEventHandler(this.OnLayoutResetHandler);
			_dataImage.FileLayout_OnItemReplaceFileEnumEvent += new FileLayout_OnItemReplaceFileEventHandler(this.OnItemReplaceFileHandler);
			_dataImage.FileLayout_OnItemRenamedEvent += new FileLayout_OnItemRenamedEventHandler( this.OnItemRenamedHandler);
			_dataImage.FileLayout_OnItemRemovedEvent += new FileLayout_OnItemRemovedEventHandler(this.OnItemRemovedHandler);
			_dataImage.FileLayout_OnItemImagePathChangedEvent += new FileLayout_OnItemImagePathChangedEventHandler(this.OnItemImagePathChangedHandler);
			_dataImage.FileLayout_OnItemEnumEvent += new FileLayout_OnItemEnumEventHandler(this.OnItemEnumHandler);
			_dataImage.FileLayout_OnItemAddedEvent += new FileLayout_OnItemAddedEventHandler(this.OnItemAddedHandler);
			_dataImage.OnFileVerifyStartEvent += new OnFileVerifyStartEventHandler(this.OnFileVerifyStartHandler);
			_dataImage.OnFileVerifyCompleteEvent += new OnFileVerifyCompleteEventHandler(this.OnFileVerifyCompleteHandler);
			_dataImage.OnFileVerifyEvent += new OnFileVerifyEventHandler(this.OnFileVerifyHandler);		
		}

		/// <summary>
		/// When raised off the UI thread it re-invokes itself synchronously through Invoke with the
		/// same arguments, so the switch always runs on the UI thread.
		/// </summary>
		private void OnWriteStatusHandler(System.Object sender, OnWriteStatusEventArgs e)
		{
			if (this.InvokeRequired)
			{
				OnWriteStatusEventHandler d = new OnWriteStatusEventHandler(this.OnWriteStatusHandler);
				object []o = {sender, e};
				this.Invoke(d, o);
			}
			else
			{
				// Prepare, lead-in, lead-out, fixup and close steps only change the status text.
				// Image, track and pregap steps assign the reported progress straight to
				// prgTotal.Value, which must lie within the bar's Minimum to Maximum (0 to 100 by
				// default) or the setter throws. Codes not listed are ignored.
				switch (e.status.GetWriteStatusCode())
				{
					case IWriteStatus.eWriteStatusCode.WS_PREPARE_IMAGE:
						sbrStatus.Panels[0].Text = "Preparing Image....";
						break;
					case IWriteStatus.eWriteStatusCode.WS_WRITING_IMAGE:
						prgTotal.Value = e.status.GetImageProgress();
						break;
					case IWriteStatus.eWriteStatusCode.WS_WRITING_TRACK:
						prgTotal.Value = e.status.GetTrackProgress();
						break;
					case IWriteStatus.eWriteStatusCode.WS_WRITING_LEAD_IN:
						sbrStatus.Panels[0].Text = "Writing Lead-in....";
						break;
					case IWriteStatus.eWriteStatusCode.WS_WRITING_PREGAP:
						prgTotal.Value = e.status.GetImageProgress();
						break;
					case IWriteStatus.eWriteStatusCode.WS_WRITING_LEAD_OUT:
						sbrStatus.Panels[0].Text = "Writing Lead-out....";
						break;
					case IWriteStatus.eWriteStatusCode.WS_FIXUP_TOC:
						sbrStatus.Panels[0].Text = "Updating Volume....";
						break;
					case IWriteStatus.eWriteStatusCode.WS_CLOSE_TRACK:
						sbrStatus.Panels[0].Text = "Closing Track....";
						break;
					// Each of the three ending codes calls EnableControls(true), which unlocks the
					// UI locked at the start and lets the form close again.
					case IWriteStatus.eWriteStatusCode.WS_WRITE_COMPLETE:
						sbrStatus.Panels[0].Text = "Write Completed!";
						MessageBox.Show("Write Complete!");
						EnableControls(true);
						break;
					case IWriteStatus.eWriteStatusCode.WS_WRITE_ABORTED:
						sbrStatus.Panels[0].Text = "Write Cancelled....";
						MessageBox.Show("Write Cancelled!");
						EnableControls(true);
						break;
					// Only unlocks the UI here; OnWriteErrorHandler shows the detailed message.
					case IWriteStatus.eWriteStatusCode.WS_WRITE_ERROR:
						sbrStatus.Panels[0].Text = "Write Error!";
						EnableControls(true);
						break;

				}
			}
		}

		private void OnTrackFileStatusHandler(System.Object sender, OnTrackFileStatusEventArgs e)
		{
			if (this.InvokeRequired)
			{
				OnTrackFileStatusEventHandler d = new OnTrackFileStatusEventHandler(this.OnTrackFileStatusHandler);
				object []o = {sender, e};
				this.Invoke(d, o);
			}
			else
			{
				// {0:00} pads the track number to two digits, so track 3 shows as 03.
				string sMsg = string.Format("Track: {0:00} - Reading....{1} - {2}", e.status.GetTrackNumber(), e.status.GetFileIndex().ToString(), e.status.GetFileName());
				sbrStatus.Panels[0].Text = sMsg;
			}
		}
		private void OnTrackFileWarningHandler(System.Object sender, OnTrackFileWarningEventArgs e)
		{
			if (this.InvokeRequired)
			{
				OnTrackFileWarningEventHandler d = new OnTrackFileWarningEventHandler(this.OnTrackFileWarningHandler);
				object []o = {sender, e};
				this.Invoke(d, o);
			}
			else
			{
				// Every warning is accepted by setting ignoreWarning to true before the box is
				// shown, so the message only reports it and offers no choice.
				e.ignoreWarning = true;
				string strErr = string.Format("File Warning({0}): {1}\n{2}", e.error.GetFileErrorCode().ToString(), e.error.GetFileName(), e.error.GetErrorMsg());
				MessageBox.Show(strErr);
				sbrStatus.Panels[0].Text = "File Warning!";
			}
		}

		/// <summary>
		/// Reports a write error in one message box and leaves the controls as they are.
		/// </summary>
		private void OnWriteErrorHandler(System.Object sender, OnWriteErrorEventArgs e)
		{
			if (this.InvokeRequired)
			{
				OnWriteErrorEventHandler d = new OnWriteErrorEventHandler(this.OnWriteErrorHandler);
				object []o = {sender, e};
				this.Invoke(d, o);
			}
			else
			{
				IDeviceError deviceError = null;
				IFileError fileError = null;
				string strError;
				IWriteError.eWriteErrorCode weCode = e.error.GetWriteErrorCode();
				// Device errors add sense details, output and source file errors add the file's
				// path, system errors add the system code, and any other code falls back to a
				// generic text.
				switch (weCode)
				{
					case IWriteError.eWriteErrorCode.WE_DEVICE_ERROR:
						deviceError = e.error.GetDeviceError();
						strError = 
							string.Format("Device Error: ({0}) {1}\n{2} - {3}", 
							deviceError.GetDeviceErrorCode().ToString(),
							deviceError.GetErrorContextMsg(), 
							deviceError.GetSenseErrorMsg(),
							deviceError.GetSenseString());
						break;
					case IWriteError.eWriteErrorCode.WE_OUTPUT_FILE_ERROR:
						fileError = e.error.GetFileError();
						strError = 
							string.Format("Output File Error: ({0}) {1}\nPath: %{2}", 
							fileError.GetFileErrorCode().ToString(),
							fileError.GetErrorMsg(), 
							fileError.GetFileName());
						break;
					case IWriteError.eWriteErrorCode.WE_SOURCE_FILE_ERROR:
						fileError = e.error.GetFileError();
						strError = 
							string.Format("Source File Error: ({0}) {1}\nPath: %{2}", 
							fileError.GetFileErrorCode().ToString(),
							fileError.GetErrorMsg(), 
							fileError.GetFileName());
						break;
					case IWriteError.eWriteErrorCode.WE_SYSTEM_ERROR:
						strError = 
							string.Format("System Error: ({0}) - {1}.", 
							e.error.GetSystemErrorCode().ToString(),
							e.error.GetErrorMsg());
						break;

					default:
						strError = 
							string.Format("Write Error: ({0}) - {1}", 
							e.error.GetWriteErrorCode().ToString(),
							e.error.GetErrorMsg());
						break;
				}
				MessageBox.Show(strError);

			}
		}			
			
		private void OnEraseStatusHandler(System.Object sender, OnEraseStatusEventArgs e)
		{
		}

		private void OnEraseErrorHandler(System.Object sender, OnEraseErrorEventArgs e)
		{
		}

		/// <summary>
		/// Mirrors each added folder into the tree. The node shows the folder name, its Tag holds
		/// the full image path, and it is attached under the node whose Tag matches the parent's
		/// image path. If no such node is found, the folder gets no node. Files are skipped here
		/// and appear when the list is reloaded.
		/// </summary>
		private void OnItemAddedHandler(System.Object sender, FileLayout_DataItemEventArgs e)
		{
			if (e.dataItem.IsFolder()) 
			{
				TreeNode node = new TreeNode(e.dataItem.GetImageName(), 1, 2);
				node.Tag = e.dataItem.GetImagePath();
				TreeNode parentNode = FindTreeItem(tvwFolders.Nodes[0], e.dataItem.GetParentFolder().GetImagePath());
				if (parentNode != null) {parentNode.Nodes.Add(node);}
				sbrStatus.Panels[0].Text = "Adding... " + e.dataItem.GetImagePath();
			}
		}
		/// <summary>
		/// Raised for each item while LoadFileList calls EnumerateItems. Folders are skipped
		/// because the tree shows them, and each file becomes a row whose Tag keeps its image path
		/// for later remove and rename.
		/// </summary>
		private void OnItemEnumHandler(System.Object sender, FileLayout_DataItemEventArgs e)
		{
			if (!e.dataItem.IsFolder()) 
			{
				ListViewItem item = new ListViewItem(e.dataItem.GetImageName(), 3);
				item.Tag = e.dataItem.GetImagePath();
				// Size in KB with two decimals and group separators; for example, 1536 bytes /
				// 1024.0 gives 1.50 KB.
				item.SubItems.Add(string.Format("{0:###,###,##0.00} KB", e.dataItem.GetFileSize() / 1024.0));
				// GetFileTime's value goes through Convert.ToDateTime and is shown in the current
				// culture's format.
				item.SubItems.Add(Convert.ToDateTime(e.dataItem.GetFileTime()).ToString());
				lvwImageFiles.Items.Add(item);
			}
		}
		
		/// <summary>
		/// A renamed folder's node, and each node below it, takes its new image path as Tag.
		/// </summary>
		private void OnItemImagePathChangedHandler(System.Object sender, FileLayout_DataItemEventArgs e)
		{
			// The lookup must use the previous path, because the node's Tag still holds it; files
			// have no node and are skipped.
			TreeNode node = e.dataItem.IsFolder() ? FindTreeItem(tvwFolders.Nodes[0], e.dataItem.GetPreviousImagePath()) : null;
			if (node != null) node.Tag = e.dataItem.GetImagePath();
		}
		
		/// <summary>
		/// Removing a folder's node also removes its whole subtree. Removed files leave the list
		/// only when UpdateImage reloads it.
		/// </summary>
		private void OnItemRemovedHandler(System.Object sender, FileLayout_DataItemEventArgs e)
		{
			if (e.dataItem.IsFolder()) 
			{
				TreeNode node = FindTreeItem(tvwFolders.Nodes[0], e.dataItem.GetImagePath());
				if (node != null) 
				{
					node.Remove();
				}
			}
		}
		private void OnItemRenamedHandler(System.Object sender, FileLayout_DataItemEventArgs e)
		{
		}

		/// <summary>
		/// Asked when an added file clashes with one imported from the last session; the Yes or No
		/// answer is returned through e.replace.
		/// </summary>
		private void OnItemReplaceFileHandler(System.Object sender, FileLayout_ItemReplaceFileEventArgs e)
		{
			string strMsg = string.Format("Imported file from the last session on this disc: \n{0}\nWould you like to replace it with: \n{1} ?", e.dataItem.GetImagePath(), e.newSourcePath);
			DialogResult objResult = MessageBox.Show(strMsg, "Replace?", MessageBoxButtons.YesNo);
			if (objResult == DialogResult.Yes)
				e.replace = true;
			else
				e.replace = false;
		}
		/// <summary>
		/// mnuFileClear_Click only calls ResetLayout, so this handler is what empties the tree and
		/// list and restores the New Disc volume ID.
		/// </summary>
		private void OnLayoutResetHandler(System.Object sender, ImageIDEventArgs e)
		{
			ResetImage();
		}

		/// <summary>
		/// Runs once per verified file. The four error codes each show a box naming the disc and
		/// source paths, and other codes show nothing; the status text and progress are then
		/// updated for every file.
		/// </summary>
		private void OnFileVerifyHandler(System.Object sender, DataImage_OnFileVerifyEventArgs e)
		{
			if (this.InvokeRequired)
			{
				OnFileVerifyEventHandler d = new OnFileVerifyEventHandler(this.OnFileVerifyHandler);
				object []o = {sender, e};
				this.Invoke(d, o);
			}
			else
			{
				string sMessage;
				switch(e.fvStatus)
				{
					case DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode.FV_VERIFY_ERROR_SIZE:
						sMessage = string.Format("Verify Error - Size of Source and Destination file did not match: \n" +
							"{0} (disc)\n{1} (source)", e.dataItem.GetImagePath(), e.dataItem.GetSourceFilePath());
						MessageBox.Show(sMessage);
						break;
					case DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode.FV_VERIFY_ERROR_COMPARE:
						sMessage = string.Format("Verify Error - Source and Destination files did not match: \n" +
							"{0} (disc)\n{1} (source)", e.dataItem.GetImagePath(), e.dataItem.GetSourceFilePath());
						MessageBox.Show(sMessage);
						break;
					case DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode.FV_VERIFY_ERROR_READ_DEST:
						sMessage = string.Format("Verify Error - Error Reading Destination file.\n" +
							"{0} (disc)\n{1} (source)", e.dataItem.GetImagePath(), e.dataItem.GetSourceFilePath());
						MessageBox.Show(sMessage);
						break;
					case DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode.FV_VERIFY_ERROR_READ_SRC:
						sMessage = string.Format("Verify Error - Error Reading Source file.\n" +
							"{0} (disc)\n{1} (source)", e.dataItem.GetImagePath(), e.dataItem.GetSourceFilePath());
						MessageBox.Show(sMessage);
						break;
					default:
						break;
				}
				sMessage = string.Format("Auto-Verify... {0}", e.dataItem.GetImagePath());
				sbrStatus.Panels[0].Text = sMessage;
				// A truncated whole percentage of files checked: file 3 of 8 gives 0.375 * 100 =
				// 37.5, which becomes 37.
				int iPcnt = (int)(((double)e.fileIndex / (double)e.fileCount) * 100);
				prgTotal.Value = iPcnt;
			}
		}

		private void OnFileVerifyCompleteHandler(System.Object sender, DataImage_OnFileVerifyCompleteEventArgs e)
		{
			if (this.InvokeRequired)
			{
				OnFileVerifyCompleteEventHandler d = new OnFileVerifyCompleteEventHandler(this.OnFileVerifyCompleteHandler);
				object []o = {sender, e};
				this.Invoke(d, o);
			}
			else
			{
				string sMessage;
				// For example, 5 matches out of 6 files reads "(5 of 6) Matched!".
				sMessage = string.Format("Auto-Verify...Complete -  ({0} of {1}) Matched!", e.matchedFiles.ToString(), e.fileCount.ToString());
				sbrStatus.Panels[0].Text = sMessage;
			}
		}
		
		private void OnFileVerifyStartHandler(System.Object sender, DataImage_OnFileVerifyStartEventArgs e)
		{
			if (this.InvokeRequired)
			{
				OnFileVerifyStartEventHandler d = new OnFileVerifyStartEventHandler(this.OnFileVerifyStartHandler);
				object []o = {sender, e};
				this.Invoke(d, o);
			}
			else
			{
				string sMessage;
				// Shown once before the per-file verify events begin.
				sMessage = string.Format("Auto-Verify...{0} new files", e.fileCount.ToString());
				sbrStatus.Panels[0].Text = sMessage;
			}
		}
		
		private void OnAVStatusHandler(System.Object sender, OnAVStatusEventArgs e)
		{
		}

		/// <summary>
		/// Adds each dropped path under the selected tree folder, then refreshes the list and the
		/// totals. For example, with "\\Docs" selected, dropping C:\Photos calls
		/// AddFolder("C:\\Photos\\*.*", "\\Docs\\Photos"), while a dropped file keeps its own name
		/// under the same folder.
		/// </summary>
		private void PerformDragDrop(DragEventArgs e)
		{

			this.Cursor = Cursors.WaitCursor;
			string strPath = "";
			// The root's Tag is "\\", so it is treated as an empty prefix to avoid a doubled
			// separator ("\\\\name"); no selection also means the root.
			if (tvwFolders.SelectedNode != null && tvwFolders.SelectedNode.Tag.ToString() != "\\")
			{
				strPath = tvwFolders.SelectedNode.Tag.ToString();
			}
			// The DragEnter handlers accept only FileDrop data, so the cast yields the dropped
			// full paths.
			string[] objFiles = (string [])e.Data.GetData(DataFormats.FileDrop);
			foreach(string strFile in objFiles)
			{
				// See if item is a Directory Or File, then create each item in the Image.
				if (IsPathDirectory(strFile))
				{
					System.IO.DirectoryInfo objDir = new System.IO.DirectoryInfo(strFile);
					_fileLayout.AddFolder(objDir.FullName + "\\*.*", strPath + "\\" + objDir.Name);
				}
				else
				{
					// Create a file in the image
					System.IO.FileInfo objFile = new System.IO.FileInfo(strFile);
					_fileLayout.AddItem(objFile.FullName, strPath + "\\" + objFile.Name);
				}
			}
			// Must update all the UI Controls to represent the current image.
			UpdateImage();
			this.Cursor = Cursors.Default;
		}


		/// <summary>
		/// Locks (false) or unlocks (true) the UI around a write or save. Passing false also
		/// enables Cancel, shows the wait cursor and, through _closeOK, blocks closing.
		/// </summary>
		private void EnableControls(bool bEnable)
		{
			mnuFile.Enabled = bEnable;
			// Without a writer there is no device for the device menu, the import or the write.
			mnuDevice.Enabled = bEnable && _device != null;
			// Depends only on _device; while the UI is locked it still cannot be reached, because
			// its parent mnuFile is disabled.
			mnuImportLastSession.Enabled = _device != null;
			mnuHelp.Enabled = bEnable;
			cboDevices.Enabled = bEnable;
			cboWriteSpeed.Enabled = bEnable;
			btnWriteDisc.Enabled = bEnable && _device != null;
			chkCacheImage.Enabled = bEnable;
			chkFinalizeDisc.Enabled = bEnable;
			chkTestWrite.Enabled = bEnable;
			chkUseMode2XA.Enabled = bEnable;
			chkAutoVerify.Enabled = bEnable;
			chkUseFileDates.Enabled = bEnable;
			cboVolumeType.Enabled = bEnable;
			chkDiscAtOnce.Enabled = bEnable;
			txtVolumeID.Enabled = bEnable;
			tvwFolders.Enabled = bEnable;
			lvwImageFiles.Enabled = bEnable;

			// This reads _device when a device is selected. Buffer protection is always forced on
			// and can be toggled only when the drive reports under-run-free support.
			if (_device != null && _device.IsFeatureSupported(IDevice.eFeatures.FEATURE_BUFFER_UNDER_RUN_FREE))
			{
				chkBufferProtect.Enabled = bEnable;
				chkBufferProtect.Checked = true;
			}
			else
			{
				chkBufferProtect.Enabled = false;
				chkBufferProtect.Checked = true;
			}
			// Cancel is the inverse of the rest and can be used only while an operation is
			// running.
			btnCancel.Enabled = !bEnable;
			_closeOK = bEnable;
			if (bEnable)
			{
				this.Cursor = Cursors.Default;
			}
			else
			{
				this.Cursor = Cursors.WaitCursor;
			}
			// Pumps messages so the new enabled states and cursor paint before the caller goes on.
			Application.DoEvents();
		}
		/// <summary>
		/// Clears the list, then EnumerateItems raises the item-enum event for that folder's
		/// contents, and OnItemEnumHandler adds the file rows; BeginUpdate and EndUpdate stop the
		/// list repainting for each row.
		/// </summary>
		private void LoadFileList(string sCurrentImagePath)
		{
			lvwImageFiles.Items.Clear();
			this.Cursor = Cursors.WaitCursor;
			
			//get all files present in current folder of Layout Tree	
			lvwImageFiles.BeginUpdate();
			_fileLayout.EnumerateItems(sCurrentImagePath);
			lvwImageFiles.EndUpdate();
			this.Cursor = Cursors.Default;

		}
		private void LoadWriteSpeedCombo()
		{
			cboWriteSpeed.Items.Clear();
			// Refreshes the device state before its speed list is read.
			_device.Refresh(false);
			int iCount = _device.GetWriteSpeedCount();
			// A drive that reports no speeds gets a single MAX entry with value 0.
			if (iCount == 0)
			{
				cboWriteSpeed.Items.Add(new ValuePair("MAX", 0));
			}
			else
			{
				for (short i=0; i<iCount; i++ )
				{
					uint uSpeed = _device.GetWriteSpeedValue(i);
					double dDisplaySpeed = _device.CalculateDisplaySpeed(uSpeed);
					// Each entry pairs a label with the raw speed that the write handlers pass to
					// WriteSpeed; {0:N1} shows one decimal, so 16 becomes 16.0x.
					string sSpeed = string.Format("{0:N1}x", dDisplaySpeed);
					cboWriteSpeed.Items.Add(new ValuePair(sSpeed, uSpeed));
				}

			}
			if (cboWriteSpeed.Items.Count > 0) cboWriteSpeed.SelectedIndex = 0;
		}
		private void RecalcImageSize()
		{
			ulong lSize;
			lSize = _dataImage.GetImageSizeBytes();
			// Bytes divided by 1048576 gives MB; for example, 5242880 bytes shows 5.00 MB.
			StatusBarPanel1.Text = string.Format("Data Image Size: {0:N2} MB", lSize / 1048576.0);
			StatusBarPanel2.Text = "Files: " + _fileLayout.GetFileCount().ToString();
			StatusBarPanel3.Text = "Directories: " + _fileLayout.GetFolderCount().ToString();
		}



		/// <summary>
		/// Rebuilds the UI for an empty image but does not clear _fileLayout itself. The tree gets
		/// one root whose Tag "\\" is where every FindTreeItem search and root-level drop starts,
		/// and both the root text and the volume ID become New Disc.
		/// </summary>
		private void ResetImage()
		{
			lvwImageFiles.Items.Clear();
			tvwFolders.Nodes.Clear();
			string strNewDisc = "New Disc";
			_dataImage.GetVolumeInfo().VolumeID = strNewDisc;
			TreeNode objRootNode = new TreeNode(strNewDisc, 0, 0);
			objRootNode.Tag = "\\";
			tvwFolders.Nodes.Add(objRootNode);
			tvwFolders.SelectedNode = objRootNode;
			// Set after the root is added: TextChanged copies this text into Nodes[0], which
			// throws on an empty tree.
			txtVolumeID.Text = strNewDisc;
			RecalcImageSize();
		}
		/// <summary>
		/// Depth-first search from sourceNode for the node whose Tag string equals the image path
		/// exactly (case-sensitive); it returns the first match or null. Every node it visits needs
		/// a non-null Tag.
		/// </summary>
		private TreeNode FindTreeItem(TreeNode sourceNode, string sImagePath)
		{
			TreeNode nodeFound = null;
			// check corner case
			if (sourceNode.Tag.ToString() == sImagePath) 
			{
				return sourceNode;
			}

			foreach(TreeNode node in sourceNode.Nodes)
			{
				if (node.Tag.ToString() == sImagePath)
				{
					return node;
				}
				nodeFound = FindTreeItem(node, sImagePath);
				if (nodeFound != null)
				{
					return nodeFound;
				}
			}
			return null;
		}
		private bool IsPathDirectory(string strPath)
		{
			return System.IO.Directory.Exists(strPath);
		}
		/// <summary>
		/// Removes every occurrence, rescanning from the start after each cut, so joined pieces can
		/// match again: Strip("aabb", "ab") gives "ab", then "". An empty RemoveString returns the
		/// input at once, because IndexOf("") is always 0 and the loop would never end.
		/// </summary>
		private string Strip(string FullString, string RemoveString)
		{
			if (string.IsNullOrEmpty(RemoveString)) return FullString;
			for(int i=FullString.IndexOf(RemoveString);  i!= -1; i=FullString.IndexOf(RemoveString))
			{
				FullString = FullString.Substring(0,i) + FullString.Substring(i+RemoveString.Length);
			}
			return FullString;
		}
		/// <summary>
		/// Reloads the list for the selected folder (the root when none is selected), expands that
		/// node so new subfolders show, and refreshes the totals. The UI actions call it after each
		/// layout change.
		/// </summary>
		private void UpdateImage()
		{
			// refresh file list
			if (tvwFolders.SelectedNode == null)
			{
				LoadFileList("\\");
				tvwFolders.Nodes[0].Expand();
			}
			else
			{
				LoadFileList(tvwFolders.SelectedNode.Tag.ToString());
				tvwFolders.SelectedNode.Expand();
			}
			RecalcImageSize();
		}
		/// <summary>
		/// Lists only writers, each with the device's own index, which
		/// cboDevices_SelectedIndexChanged passes back to GetDevice. Setting SelectedIndex to 0
		/// raises that handler, so _device is set here when a writer exists and otherwise stays
		/// null.
		/// </summary>
		private void LoadDeviceCombo()
		{
			cboDevices.Items.Clear();
			for(short i=0; i < _dvdEngine.GetDeviceCount(); i++)
			{
				IDevice pDevice;
				pDevice = _dvdEngine.GetDevice(i);
				if (pDevice.IsWriter())
				{
					ValuePair objVPair = new ValuePair(pDevice.GetDeviceString(), pDevice.GetDeviceIndex());
					cboDevices.Items.Add(objVPair);
				}
			}
			if (cboDevices.Items.Count > 0)
			{
				cboDevices.SelectedIndex = 0;												  
			}	
		}

		/// <summary>
		/// Refuses the write when no disc is present, the disc is not open, or the free space is
		/// smaller than the image. Free bytes are free blocks times the image block size; for
		/// example, 1000 blocks at 2048 bytes gives 2048000 bytes.
		/// </summary>
		private bool CheckWriteDisc()
		{
			//Reload Curremt media Info
			_device.Refresh(true);
			IDiscInfo pDiscInfo = _device.GetDiscInfo();
			if (pDiscInfo.GetMediaType() == IDiscInfo.eMediaType.MEDIA_NONE || !pDiscInfo.IsOpen())
			{
				MessageBox.Show("Please Insert Writable Media before continuing!");
				return false;
			}
			// Check for enough free space available on the drive
			ulong ulFree;
			ulong ulRequired;
			ulFree = _device.GetFreeSpaceBlocks(true) * (ulong)(short)_dataImage.GetBlockSize();
			ulRequired = _dataImage.GetImageSizeBytes();
			if (ulFree < ulRequired) 
			{
				string sMsg = string.Format("Free Space on the loaded disc is  {0:N2} MB!"+
					"This data image requires  {1:N2} MB of Free Space!", ulFree/1024.0/1024, ulRequired/1024.0/1024);
				MessageBox.Show(sMsg);
				return false;
			}
			return true;
		}


		/// <summary>
		/// Loads the last session of the inserted disc into the image. On success the volume ID box
		/// takes the imported ID, the tree is expanded and the list and totals are reloaded.
		/// </summary>
		private void mnuFileImportLastSession_Click(object sender, System.EventArgs e)
		{
			Application.DoEvents();
			_device.Refresh(false);
			if (_device.GetDiscInfo().GetMediaType() == IDiscInfo.eMediaType.MEDIA_NONE)
			{
				MessageBox.Show("Please Insert a disc before continuing!");
				return;
			}
			sbrStatus.Panels[0].Text = "Importing Previous Session...";
			if (!_dataImage.ImportDiscSession(_device, default(IDataImage.eVolumeType), 0))
			{
				MessageBox.Show("Previous Session could not be imported!");
				return;
			}
			txtVolumeID.Text = _dataImage.GetVolumeInfo().VolumeID;
			if (tvwFolders.Nodes.Count > 0) tvwFolders.Nodes[0].ExpandAll();
			UpdateImage();
		}

		/// <summary>
		/// The tree and list are cleared by OnLayoutResetHandler, not here.
		/// </summary>
		private void mnuFileClear_Click(object sender, System.EventArgs e)
		{
			Application.DoEvents();
			_fileLayout.ResetLayout();
		}

		private void mnuFileExit_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		/// <summary>
		/// Removes the selected folder by its Tag path; its node then disappears through
		/// OnItemRemovedHandler.
		/// </summary>
		private void mnuFileRemoveDir_Click(object sender, System.EventArgs e)
		{
			Application.DoEvents();
			if (tvwFolders.SelectedNode == null)
			{
				MessageBox.Show("No Item Selected.", Application.ProductName, 
					MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return;
			}
			// Remove item from Image
			if (!_fileLayout.RemoveItem(tvwFolders.SelectedNode.Tag.ToString()))
			{
				MessageBox.Show("Item could not be removed.", Application.ProductName, 
					MessageBoxButtons.OK, MessageBoxIcon.Error);
				return;
			}
			// Must update all the UI Controls to represent the current image.
			UpdateImage();
		}

		/// <summary>
		/// Uses the first selected row, since the list allows only one; the list is reloaded even
		/// when the removal fails.
		/// </summary>
		private void mnuFileRemoveFile_Click(object sender, System.EventArgs e)
		{
			Application.DoEvents();
			if (lvwImageFiles.SelectedItems.Count == 0)
			{
				MessageBox.Show("No Item Selected.", Application.ProductName, 
					MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return;
			}
			// Remove item from Image
			if (!_fileLayout.RemoveItem(lvwImageFiles.SelectedItems[0].Tag.ToString()))
			{
				MessageBox.Show("Item could not be removed.", Application.ProductName, 
					MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			// Must update all the UI Controls to represent the current image.
			UpdateImage();
		}

		/// <summary>
		/// Copies the volume ID, type and verify flag onto the image, then starts saving it as an
		/// ISO file. The write status events report progress and unlock the UI, and any exception
		/// here unlocks it at once.
		/// </summary>
		private void mnuFileSaveImageAsISO_Click(object sender, System.EventArgs e)
		{
			Application.DoEvents();
			try
			{
				ValuePair item;
				SaveFileDialog objLocalDlg = new SaveFileDialog();
				
				objLocalDlg.Title = "Save as Image File";
				objLocalDlg.Filter = "ISO file (*.iso)|*.iso";
				objLocalDlg.FileName = "Test.iso";

				if (objLocalDlg.ShowDialog() == DialogResult.Cancel)
				{
					return;
				}
				string strFile = objLocalDlg.FileName;
				// update volume ID
				_dataImage.GetVolumeInfo().VolumeID = txtVolumeID.Text;
				_dataImage.ImageID = 1;
				// save volume Type
				item = (ValuePair)cboVolumeType.Items[cboVolumeType.SelectedIndex];
				_dataImage.VolumeType = (IDataImage.eVolumeType)item.Value;
				// update verify Data flag
				_dataImage.VerifyData = chkAutoVerify.Checked;
				
				// save Image File
				if (!_dataImage.SaveImageFile(strFile))
				{
					MessageBox.Show("Image Write could not be started.");
					return;

				}
				else
				{
					EnableControls(false);
				}
			}
			catch
			{
				EnableControls(true);
			}
		}

		/// <summary>
		/// Writes an existing ISO file to disc. It runs its own media check in place of
		/// CheckWriteDisc, so there is no free-space test, and caching is turned off. Any exception
		/// unlocks the UI.
		/// </summary>
		private void mnuFileWriteDiscFromISO_Click(object sender, System.EventArgs e)
		{
			Application.DoEvents();
			try
			{
				OpenFileDialog objLocalDlg = new OpenFileDialog();
				
				objLocalDlg.Title = "Write ISO File";
				objLocalDlg.Filter = "ISO file (*.iso)|*.iso";

				if (objLocalDlg.ShowDialog() == DialogResult.Cancel)
				{
					return;
				}
				string strFile = objLocalDlg.FileName;

				// Reload Curremt media Info
				_device.Refresh(true);
				IDiscInfo pDiscInfo = _device.GetDiscInfo();
				if (pDiscInfo.GetMediaType() == IDiscInfo.eMediaType.MEDIA_NONE || !pDiscInfo.IsOpen())
				{
					MessageBox.Show("Please Insert Writable Media before continuing!");
					return;
				}

				// set the image id to a valid number
				_dataImage.ImageID = 1;

				// set Write Speed
				ValuePair item = (ValuePair)cboWriteSpeed.Items[cboWriteSpeed.SelectedIndex];
				_dataImage.WriteSpeed = (uint)item.Value;
				// turn verify off...no files are in the image and disc that already has
				//   a file system wouldn't end well...
				_dataImage.VerifyData = false;
				_dataImage.CacheMode = false;
				_dataImage.TestMode = chkTestWrite.Checked;
				_dataImage.CloseDisc = chkFinalizeDisc.Checked;
				_dataImage.BufferProtect = chkBufferProtect.Checked;
				// set file writing mode to perform track at once if checked
				if (chkDiscAtOnce.Checked)
				{
					_dataImage.DataWriteMode = IDataImage.eDataWriteMode.WRITE_FLAG_USE_TRACK_AT_ONCE | 
											   IDataImage.eDataWriteMode.WRITE_MODE_MASK;
				}
				else
				{
					_dataImage.DataWriteMode = IDataImage.eDataWriteMode.WRITE_MODE;
				}

				if (!_dataImage.WriteDiscFromImageFile(strFile, _device))
				{
					MessageBox.Show("Disc Write could not be started.");
					return;

				}
				else
				{
					EnableControls(false);
				}
			}
			catch
			{
				EnableControls(true);
			}
		}

		/// <summary>
		/// Adds the chosen VIDEO_TS folder's layout to the image and shows the engine's DVD layout
		/// error code on failure. Only the totals are refreshed, not the tree or list.
		/// </summary>
		private void mnuFileAddVideoLayout_Click(object sender, System.EventArgs e)
		{
			folderBrowserDialog1.ShowNewFolderButton = false;
			folderBrowserDialog1.Description = "Select a VIDEO_TS folder...";
			if (folderBrowserDialog1.ShowDialog() != DialogResult.OK)
			{
				return;
			}
			string strPath = folderBrowserDialog1.SelectedPath;
			if (!_dataImage.AddDVDVideoLayout(strPath))
			{
				string sMsg = string.Format("Error Adding DVD-Video Image({0}).", _dataImage.GetDVDLayoutError().ToString());
				MessageBox.Show(sMsg);
			}
			RecalcImageSize();
		}

		private void mnuDeviceDiscInfo_Click(object sender, System.EventArgs e)
		{
			frmDiscInfo frmDisc = new frmDiscInfo();
			frmDisc.ShowDiscInfo(_device, this);
		}

		private void mnuDeviceEject_Click(object sender, System.EventArgs e)
		{
			// Acts on the current writer; the Device menu is disabled while _device is null.
			_device.Eject(true);
		}

		private void mnuDeviceCloseTray_Click(object sender, System.EventArgs e)
		{
			_device.Load(true);
		
		}

		/// <summary>
		/// The erase dialog gets the engine and the current device, and the using block disposes it
		/// after it closes.
		/// </summary>
		private void mnuDeviceEraseDisc_Click(object sender, System.EventArgs e)
		{
			using(frmErase frmEraseDlg = new frmErase(_dvdEngine, _device))
			{
				frmEraseDlg.ShowDialog(this);
			}
		}

		/// <summary>
		/// Hands the image and this form to frmBoot to edit boot options.
		/// </summary>
		private void mnuFileBootOptions_Click(object sender, System.EventArgs e)
		{
			frmBoot frmBootDlg = new frmBoot();
			frmBootDlg.ShowBootOptions(_dataImage, this);
		}

		/// <summary>
		/// Only requests the abort; the UI stays locked until an ending write status unlocks it.
		/// </summary>
		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			sbrStatus.Panels[0].Text = "Aborting Write... Please Wait!";
			_dataImage.CancelWrite();
		}

		/// <summary>
		/// Copies every option from the controls onto _dataImage at this moment, so edits to them
		/// matter only when a write starts. WriteDisc only starts the write, and the UI stays
		/// locked until an ending status arrives.
		/// </summary>
		private void btnWriteDisc_Click(object sender, System.EventArgs e)
		{
			// Check the media and device for enough space
			if (!CheckWriteDisc()) return;
			
			// update volume ID
			_dataImage.GetVolumeInfo().VolumeID = txtVolumeID.Text;
			_dataImage.ImageID = 1;
			// save Write Speed
			ValuePair item = (ValuePair)cboWriteSpeed.Items[cboWriteSpeed.SelectedIndex];
			_dataImage.WriteSpeed = (uint)item.Value;
			// save volume Type
			item = (ValuePair)cboVolumeType.Items[cboVolumeType.SelectedIndex];
			_dataImage.VolumeType = (IDataImage.eVolumeType)item.Value;
			// update verify Data flag
			_dataImage.VerifyData = chkAutoVerify.Checked;
			// update mode2XA Data flag
			_dataImage.Mode2XA = chkUseMode2XA.Checked;
			// update Cache Mode
			_dataImage.CacheMode = chkCacheImage.Checked;
			// update test Mode
			_dataImage.TestMode = chkTestWrite.Checked;
			// update finalize disc
			_dataImage.CloseDisc = chkFinalizeDisc.Checked;
			// update buffer protection
			_dataImage.BufferProtect = chkBufferProtect.Checked;
			// set file writing mode to perform track at once if checked
			if (chkDiscAtOnce.Checked)
			{
				_dataImage.DataWriteMode = IDataImage.eDataWriteMode.WRITE_FLAG_USE_TRACK_AT_ONCE | 
										   IDataImage.eDataWriteMode.WRITE_MODE_MASK;
			}
			else
			{
				_dataImage.DataWriteMode = IDataImage.eDataWriteMode.WRITE_MODE;
			}
			//Create Image and Write disc
			if (!_dataImage.WriteDisc(_device))
			{
				MessageBox.Show("Disc Write could not be started!");
				return;
			}
			EnableControls(false);
		}

		private void frmMain_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			e.Cancel = !_closeOK;
		}

		/// <summary>
		/// The order matters. The engine must initialize before devices are listed, and
		/// EnableControls can run before the image exists because it never touches it. Handlers are
		/// attached before the first ResetLayout. ResetImage runs last and builds the tagged root
		/// node that the later handlers search from.
		/// </summary>
		private void frmMain_Load(object sender, System.EventArgs e)
		{
			// Initialize this instance of the SDK before anything else
			_dvdEngine = new DVDEngine();
			this.Text = string.Format("DataWriter(C#) NMSDVD Burning SDK for .NET - Version {0}", _dvdEngine.GetVersion());
			if (!_dvdEngine.Initialize(false))
			{
				MessageBox.Show("Devices Cannot be initialized...Contact support!");
				// Closing is refused until _closeOK is set.
				_closeOK = true;
				this.Close();
				Application.Exit();
				return;
			}
			LoadDeviceCombo();
			// Assign Image list to Treeview and ListView
			tvwFolders.ImageList = ImageList1;
			lvwImageFiles.SmallImageList = ImageList1;
			EnableControls(true);


			//	Create a DataImage
			_dataImage = _dvdEngine.CreateDataImage();
			
			// create a reference to the fileLayout helper object
			_fileLayout = _dataImage.GetFileLayout();
			AssignDelegateHandlers();

			// blank image
			_fileLayout.ResetLayout();

			// update the volume Type combo with supported values
			cboVolumeType.Items.Add(new ValuePair("ISO9660", (int)IDataImage.eVolumeType.VOLUME_ISO9660));
			cboVolumeType.Items.Add(new ValuePair("UDF", (int)IDataImage.eVolumeType.VOLUME_UDF));
			cboVolumeType.Items.Add(new ValuePair("ISO9660/Joliet Bridge", (int)IDataImage.eVolumeType.VOLUME_ISO9660_JOLIET));
			cboVolumeType.Items.Add(new ValuePair("ISO9660/UDF (DVDVideo) Bridge", (int)IDataImage.eVolumeType.VOLUME_ISO9660_UDF_DVD));
			cboVolumeType.Items.Add(new ValuePair("ISO9660/Joliet/UDF Bridge", (int)IDataImage.eVolumeType.VOLUME_ISO9660_JOLI_UDF_DVD));
			// Index 3 is the ISO9660/UDF (DVDVideo) Bridge entry. Setting it has no handler, so
			// the value is pushed to the image by hand.
			cboVolumeType.SelectedIndex = 3;
			ValuePair item = (ValuePair)cboVolumeType.Items[cboVolumeType.SelectedIndex];
			_dataImage.VolumeType = (IDataImage.eVolumeType)item.Value;
			// update the ISOLevel to the default if desired
			_dataImage.ISOLevel = IDataImage.eISOLevel.ISO_LEVEL1;
			
			// update dates
			_dataImage.UseFileDates = true;
			// Changing Checked raises CheckedChanged, which writes the same value to _dataImage
			// again.
			chkUseFileDates.Checked = true;
			// create a blank disc
			ResetImage();

		}

		/// <summary>
		/// Runs for each selection, including the first one made by LoadDeviceCombo. Buffer
		/// protection follows the same rule as in EnableControls: always checked, and enabled only
		/// when the drive reports under-run-free support.
		/// </summary>
		private void cboDevices_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// reassign device
			ValuePair item = (ValuePair)cboDevices.Items[cboDevices.SelectedIndex];
			_device = _dvdEngine.GetDevice((short)item.Value);
			
			// reload the write speed combo for the selected device
			LoadWriteSpeedCombo();
			if (_device.IsFeatureSupported(IDevice.eFeatures.FEATURE_BUFFER_UNDER_RUN_FREE))
			{
				chkBufferProtect.Enabled = true;
				chkBufferProtect.Checked = true;
			}
			else
			{
				chkBufferProtect.Enabled = false;
				chkBufferProtect.Checked = true;
			}
		}

		private void tvwFolders_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			PerformDragDrop(e);
		}

		private void lvwImageFiles_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			PerformDragDrop(e);
		}

		private void lvwImageFiles_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			// Accepts only file-system drops, and only as a copy.
			if ( e.Data.GetDataPresent(System.Windows.Forms.DataFormats.FileDrop) ) 
			{
				e.Effect = System.Windows.Forms.DragDropEffects.Copy;
			} 
			else 
			{
				e.Effect = System.Windows.Forms.DragDropEffects.None;
			}
		}

		private void tvwFolders_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			if ( e.Data.GetDataPresent(System.Windows.Forms.DataFormats.FileDrop) ) 
			{
				e.Effect = System.Windows.Forms.DragDropEffects.Copy;
			} 
			else 
			{
				e.Effect = System.Windows.Forms.DragDropEffects.None;
			}
		}

		private void tvwFolders_AfterSelect(object sender, System.Windows.Forms.TreeViewEventArgs e)
		{
			// Nodes without a Tag, such as the designer's placeholder root, are skipped.
			if (tvwFolders.SelectedNode.Tag == null)
			{
				return;
			}
			LoadFileList(tvwFolders.SelectedNode.Tag.ToString());
		}

		private void tvwFolders_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Right) 
			{
				// A right-click selects the node under the pointer; clicking empty space clears
				// the selection, because GetNodeAt returns null there.
				tvwFolders.SelectedNode = tvwFolders.GetNodeAt(e.X, e.Y);
			}
		}

		private void chkUseFileDates_CheckedChanged(object sender, System.EventArgs e)
		{
			_dataImage.UseFileDates = chkUseFileDates.Checked;
		}

		/// <summary>
		/// A null label is a cancelled edit. A refused rename keeps the old name; the reload gives
		/// each row its new image path as Tag.
		/// </summary>
		private void lvwImageFiles_AfterLabelEdit(object sender, System.Windows.Forms.LabelEditEventArgs e)
		{
			if (e.Label == null) return;
			if (!_fileLayout.RenameFile(lvwImageFiles.Items[e.Item].Tag.ToString(), e.Label))
			{
				e.CancelEdit = true;
				MessageBox.Show("File could not be renamed.");
			}
			UpdateImage();
		}

		/// <summary>
		/// The root node shows the volume ID (txtVolumeID) and is not a folder that can be renamed.
		/// </summary>
		private void tvwFolders_AfterLabelEdit(object sender, System.Windows.Forms.NodeLabelEditEventArgs e)
		{
			if (e.Label == null) return;
			// || short-circuits, so the root is refused without calling RenameFolder.
			if (e.Node.Tag.ToString() == "\\" || !_fileLayout.RenameFolder(e.Node.Tag.ToString(), e.Label))
			{
				e.CancelEdit = true;
				MessageBox.Show("Folder could not be renamed.");
			}
			UpdateImage();
		}

		/// <summary>
		/// Needs a root at Nodes[0]; ResetImage adds it before it sets this text.
		/// </summary>
		private void txtVolumeID_TextChanged(object sender, System.EventArgs e)
		{
			// link volume id text to root node of tree
			tvwFolders.Nodes[0].Text = txtVolumeID.Text;
		}
	}
}

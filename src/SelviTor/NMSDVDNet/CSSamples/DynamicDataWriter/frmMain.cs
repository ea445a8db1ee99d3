using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using SelviTor.Utilities;
using SelviTor.NMSDVDNet;

namespace SelviTor.NMSDVDNet.CSSamples.DynamicDataWriter
{
	
	/// <summary>
	/// Main window. It queues files and folders in a hashtable, then writes them one at a time into
	/// a single open disc session, and also drives import, erase, eject and tray close for the
	/// selected recorder.
	/// </summary>
	public class frmMain : System.Windows.Forms.Form
	{
		#region INTERNAL FORM VARIABLES
		public System.Windows.Forms.MainMenu MainMenu1;
		public MenuItem mnuFile;
		public MenuItem mnuFileClear;
		public MenuItem mnuFileSep1;
		public MenuItem mnuFileExit;
		public MenuItem mnuDevice;
		public ComboBox cboDevices;
		public ComboBox cboWriteSpeed;
		public Label lblRecorder;
		public Label lblWriteSpeed;
		internal System.Windows.Forms.ImageList ImageList1;
		internal MenuItem lvmnuFileClear;
		internal MenuItem tvmnuFileClear;
		public ToolTip ToolTip1;
		internal System.Windows.Forms.StatusBar sbrStatus;
		internal System.Windows.Forms.StatusBarPanel StatusBarPanel1;
		internal System.Windows.Forms.StatusBarPanel StatusBarPanel2;
		internal System.Windows.Forms.StatusBarPanel StatusBarPanel3;
		public Button btnCancel;
		public Button btnWriteDisc;
		private System.ComponentModel.IContainer components;
		public MenuItem mnuDeviceEject;
		private MenuItem mnuCloseTray;
		private Splitter splitter1;
		private Panel pnlTree;
		private FolderBrowserDialog folderBrowserDialog1;
		internal ListView lvwImageFiles;
		internal ColumnHeader chImagePath;
		internal ColumnHeader chSize;
		internal ColumnHeader chDate;
		public CheckBox chkImportLast;
		public Label lblVolIdentifier;
		private MenuItem menuItem1;
		private MenuItem menuItem2;
		public Button btnAddFolder;
		public Button btnAddFile;
		public TextBox txtVolumeID;
		internal ProgressBar prgTotal;
		#endregion

		public frmMain()
		{

			//This call is required by the Windows Form Designer.
			InitializeComponent();

		}

		#region "OVERRIDDEN METHODS"

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#endregion

		#region "WINDOWS FORM CONTROLS INITIALIZATIONS"

		//Required by the Windows Form Designer
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SelviTor.NMSDVDNet.CSSamples.DynamicDataWriter.frmMain));
			this.MainMenu1 = new System.Windows.Forms.MainMenu(this.components);
			this.mnuFile = new System.Windows.Forms.MenuItem();
			this.mnuFileClear = new System.Windows.Forms.MenuItem();
			this.mnuFileSep1 = new System.Windows.Forms.MenuItem();
			this.mnuFileExit = new System.Windows.Forms.MenuItem();
			this.mnuDevice = new System.Windows.Forms.MenuItem();
			this.menuItem1 = new System.Windows.Forms.MenuItem();
			this.menuItem2 = new System.Windows.Forms.MenuItem();
			this.mnuDeviceEject = new System.Windows.Forms.MenuItem();
			this.mnuCloseTray = new System.Windows.Forms.MenuItem();
			this.cboDevices = new System.Windows.Forms.ComboBox();
			this.cboWriteSpeed = new System.Windows.Forms.ComboBox();
			this.lblRecorder = new System.Windows.Forms.Label();
			this.lblWriteSpeed = new System.Windows.Forms.Label();
			this.ImageList1 = new System.Windows.Forms.ImageList(this.components);
			this.lvmnuFileClear = new System.Windows.Forms.MenuItem();
			this.tvmnuFileClear = new System.Windows.Forms.MenuItem();
			this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.sbrStatus = new System.Windows.Forms.StatusBar();
			this.StatusBarPanel1 = new System.Windows.Forms.StatusBarPanel();
			this.StatusBarPanel2 = new System.Windows.Forms.StatusBarPanel();
			this.StatusBarPanel3 = new System.Windows.Forms.StatusBarPanel();
			this.prgTotal = new System.Windows.Forms.ProgressBar();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnWriteDisc = new System.Windows.Forms.Button();
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.pnlTree = new System.Windows.Forms.Panel();
			this.lvwImageFiles = new System.Windows.Forms.ListView();
			this.chImagePath = new System.Windows.Forms.ColumnHeader();
			this.chSize = new System.Windows.Forms.ColumnHeader();
			this.chDate = new System.Windows.Forms.ColumnHeader();
			this.folderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
			this.btnAddFolder = new System.Windows.Forms.Button();
			this.txtVolumeID = new System.Windows.Forms.TextBox();
			this.btnAddFile = new System.Windows.Forms.Button();
			this.chkImportLast = new System.Windows.Forms.CheckBox();
			this.lblVolIdentifier = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize) (this.StatusBarPanel1)).BeginInit();
			((System.ComponentModel.ISupportInitialize) (this.StatusBarPanel2)).BeginInit();
			((System.ComponentModel.ISupportInitialize) (this.StatusBarPanel3)).BeginInit();
			this.pnlTree.SuspendLayout();
			this.SuspendLayout();
			// 
			// MainMenu1
			// 
			System.Windows.Forms.MenuItem[] mainMenuItems = new System.Windows.Forms.MenuItem[]{this.mnuFile, this.mnuDevice};
			this.MainMenu1.MenuItems.AddRange(mainMenuItems);
			// 
			// mnuFile
			// 
			this.mnuFile.Index = 0;
			System.Windows.Forms.MenuItem[] fileMenuItems = new System.Windows.Forms.MenuItem[]{this.mnuFileClear, this.mnuFileSep1, this.mnuFileExit};
			this.mnuFile.MenuItems.AddRange(fileMenuItems);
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
			// mnuFileExit
			// 
			this.mnuFileExit.Index = 2;
			this.mnuFileExit.Shortcut = System.Windows.Forms.Shortcut.AltF4;
			this.mnuFileExit.Text = "Exit";
			this.mnuFileExit.Click += new System.EventHandler(this.mnuFileExit_Click);
			// 
			// mnuDevice
			// 
			this.mnuDevice.Index = 1;
			System.Windows.Forms.MenuItem[] deviceMenuItems = new System.Windows.Forms.MenuItem[]{this.menuItem1, this.menuItem2, this.mnuDeviceEject, this.mnuCloseTray};
			this.mnuDevice.MenuItems.AddRange(deviceMenuItems);
			this.mnuDevice.Text = "Device";
			// 
			// menuItem1
			// 
			this.menuItem1.Index = 0;
			this.menuItem1.Text = "Quick Erase";
			this.menuItem1.Click += new System.EventHandler(this.mnuDeviceErase);
			// 
			// menuItem2
			// 
			this.menuItem2.Index = 1;
			this.menuItem2.Text = "-";
			// 
			// mnuDeviceEject
			// 
			this.mnuDeviceEject.Index = 2;
			this.mnuDeviceEject.Shortcut = System.Windows.Forms.Shortcut.CtrlJ;
			this.mnuDeviceEject.Text = "Eject";
			this.mnuDeviceEject.Click += new System.EventHandler(this.mnuDeviceEject_Click);
			// 
			// mnuCloseTray
			// 
			this.mnuCloseTray.Index = 3;
			this.mnuCloseTray.Text = "Close Tray";
			this.mnuCloseTray.Click += new System.EventHandler(this.mnuDeviceCloseTray_Click);
			// 
			// cboDevices
			// 
			this.cboDevices.BackColor = System.Drawing.SystemColors.Window;
			this.cboDevices.Cursor = System.Windows.Forms.Cursors.Default;
			this.cboDevices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboDevices.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.cboDevices.ForeColor = System.Drawing.SystemColors.WindowText;
			this.cboDevices.Location = new System.Drawing.Point(66, 3);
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
			// lblRecorder
			// 
			this.lblRecorder.BackColor = System.Drawing.SystemColors.Control;
			this.lblRecorder.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblRecorder.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.lblRecorder.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblRecorder.Location = new System.Drawing.Point(16, 6);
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
			this.ImageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer) (resources.GetObject("ImageList1.ImageStream")));
			this.ImageList1.TransparentColor = System.Drawing.Color.Transparent;
			this.ImageList1.Images.SetKeyName(0, "");
			this.ImageList1.Images.SetKeyName(1, "");
			this.ImageList1.Images.SetKeyName(2, "");
			this.ImageList1.Images.SetKeyName(3, "");
			// 
			// lvmnuFileClear
			// 
			this.lvmnuFileClear.Index = -1;
			this.lvmnuFileClear.Shortcut = System.Windows.Forms.Shortcut.CtrlC;
			this.lvmnuFileClear.Text = "Clear All Items";
			// 
			// tvmnuFileClear
			// 
			this.tvmnuFileClear.Index = -1;
			this.tvmnuFileClear.Text = "";
			// 
			// sbrStatus
			// 
			this.sbrStatus.AccessibleRole = System.Windows.Forms.AccessibleRole.TitleBar;
			this.sbrStatus.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.sbrStatus.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.sbrStatus.Location = new System.Drawing.Point(0, 311);
			this.sbrStatus.Name = "sbrStatus";
			System.Windows.Forms.StatusBarPanel[] statusPanels = new System.Windows.Forms.StatusBarPanel[]{this.StatusBarPanel1, this.StatusBarPanel2, this.StatusBarPanel3};
			this.sbrStatus.Panels.AddRange(statusPanels);
			this.sbrStatus.ShowPanels = true;
			this.sbrStatus.Size = new System.Drawing.Size(554, 20);
			this.sbrStatus.SizingGrip = false;
			this.sbrStatus.TabIndex = 130;
			// 
			// StatusBarPanel1
			// 
			this.StatusBarPanel1.Name = "StatusBarPanel1";
			this.StatusBarPanel1.Width = 260;
			// 
			// StatusBarPanel2
			// 
			this.StatusBarPanel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring;
			this.StatusBarPanel2.Name = "StatusBarPanel2";
			this.StatusBarPanel2.Width = 144;
			// 
			// StatusBarPanel3
			// 
			this.StatusBarPanel3.Name = "StatusBarPanel3";
			this.StatusBarPanel3.Width = 150;
			// 
			// prgTotal
			// 
			this.prgTotal.Location = new System.Drawing.Point(248, 278);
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
			this.btnCancel.Location = new System.Drawing.Point(112, 276);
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
			this.btnWriteDisc.Location = new System.Drawing.Point(8, 276);
			this.btnWriteDisc.Name = "btnWriteDisc";
			this.btnWriteDisc.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.btnWriteDisc.Size = new System.Drawing.Size(100, 25);
			this.btnWriteDisc.TabIndex = 125;
			this.btnWriteDisc.Text = "&Write Disc";
			this.btnWriteDisc.UseVisualStyleBackColor = false;
			this.btnWriteDisc.Click += new System.EventHandler(this.btnWriteDisc_Click);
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
			this.pnlTree.Controls.Add(this.splitter1);
			this.pnlTree.Location = new System.Drawing.Point(8, 64);
			this.pnlTree.Name = "pnlTree";
			this.pnlTree.Size = new System.Drawing.Size(539, 200);
			this.pnlTree.TabIndex = 18;
			// 
			// lvwImageFiles
			// 
			this.lvwImageFiles.AllowDrop = true;
			System.Windows.Forms.ColumnHeader[] columnHeaders = new System.Windows.Forms.ColumnHeader[]{this.chImagePath, this.chSize, this.chDate};
			this.lvwImageFiles.Columns.AddRange(columnHeaders);
			this.lvwImageFiles.Dock = System.Windows.Forms.DockStyle.Fill;
			this.lvwImageFiles.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
			this.lvwImageFiles.FullRowSelect = true;
			this.lvwImageFiles.LabelEdit = true;
			this.lvwImageFiles.Location = new System.Drawing.Point(3, 0);
			this.lvwImageFiles.MultiSelect = false;
			this.lvwImageFiles.Name = "lvwImageFiles";
			this.lvwImageFiles.Size = new System.Drawing.Size(536, 200);
			this.lvwImageFiles.SmallImageList = this.ImageList1;
			this.lvwImageFiles.TabIndex = 25;
			this.lvwImageFiles.UseCompatibleStateImageBehavior = false;
			this.lvwImageFiles.View = System.Windows.Forms.View.Details;
			// 
			// chImagePath
			// 
			this.chImagePath.Text = "Item Image Path";
			this.chImagePath.Width = 320;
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
			this.chDate.Width = 120;
			// 
			// btnAddFolder
			// 
			this.btnAddFolder.BackColor = System.Drawing.SystemColors.Control;
			this.btnAddFolder.Cursor = System.Windows.Forms.Cursors.Default;
			this.btnAddFolder.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte) (0));
			this.btnAddFolder.ForeColor = System.Drawing.SystemColors.ControlText;
			this.btnAddFolder.Location = new System.Drawing.Point(232, 32);
			this.btnAddFolder.Name = "btnAddFolder";
			this.btnAddFolder.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.btnAddFolder.Size = new System.Drawing.Size(93, 24);
			this.btnAddFolder.TabIndex = 148;
			this.btnAddFolder.Text = "Add Folder...";
			this.btnAddFolder.UseVisualStyleBackColor = false;
			this.btnAddFolder.Click += new System.EventHandler(this.btnAddFolder_Click);
			// 
			// txtVolumeID
			// 
			this.txtVolumeID.AcceptsReturn = true;
			this.txtVolumeID.BackColor = System.Drawing.SystemColors.Window;
			this.txtVolumeID.Cursor = System.Windows.Forms.Cursors.IBeam;
			this.txtVolumeID.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte) (0));
			this.txtVolumeID.ForeColor = System.Drawing.SystemColors.WindowText;
			this.txtVolumeID.Location = new System.Drawing.Point(66, 32);
			this.txtVolumeID.MaxLength = 32;
			this.txtVolumeID.Name = "txtVolumeID";
			this.txtVolumeID.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.txtVolumeID.Size = new System.Drawing.Size(144, 22);
			this.txtVolumeID.TabIndex = 146;
			this.txtVolumeID.Text = "New Disc";
			// 
			// btnAddFile
			// 
			this.btnAddFile.BackColor = System.Drawing.SystemColors.Control;
			this.btnAddFile.Cursor = System.Windows.Forms.Cursors.Default;
			this.btnAddFile.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte) (0));
			this.btnAddFile.ForeColor = System.Drawing.SystemColors.ControlText;
			this.btnAddFile.Location = new System.Drawing.Point(328, 32);
			this.btnAddFile.Name = "btnAddFile";
			this.btnAddFile.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.btnAddFile.Size = new System.Drawing.Size(93, 24);
			this.btnAddFile.TabIndex = 145;
			this.btnAddFile.Text = "Add File...";
			this.btnAddFile.UseVisualStyleBackColor = false;
			this.btnAddFile.Click += new System.EventHandler(this.btnAddFile_Click);
			// 
			// chkImportLast
			// 
			this.chkImportLast.BackColor = System.Drawing.SystemColors.Control;
			this.chkImportLast.Cursor = System.Windows.Forms.Cursors.Default;
			this.chkImportLast.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte) (0));
			this.chkImportLast.ForeColor = System.Drawing.SystemColors.ControlText;
			this.chkImportLast.Location = new System.Drawing.Point(432, 37);
			this.chkImportLast.Name = "chkImportLast";
			this.chkImportLast.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.chkImportLast.Size = new System.Drawing.Size(138, 15);
			this.chkImportLast.TabIndex = 149;
			this.chkImportLast.Text = "Import Last Session";
			this.chkImportLast.UseVisualStyleBackColor = false;
			this.chkImportLast.CheckedChanged += new System.EventHandler(this.chkImportLast_CheckedChanged);
			// 
			// lblVolIdentifier
			// 
			this.lblVolIdentifier.BackColor = System.Drawing.SystemColors.Control;
			this.lblVolIdentifier.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblVolIdentifier.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte) (0));
			this.lblVolIdentifier.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblVolIdentifier.Location = new System.Drawing.Point(-6, 32);
			this.lblVolIdentifier.Name = "lblVolIdentifier";
			this.lblVolIdentifier.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblVolIdentifier.Size = new System.Drawing.Size(68, 15);
			this.lblVolIdentifier.TabIndex = 147;
			this.lblVolIdentifier.Text = "Volume ID:";
			this.lblVolIdentifier.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// frmMain
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(554, 331);
			this.Controls.Add(this.btnAddFolder);
			this.Controls.Add(this.txtVolumeID);
			this.Controls.Add(this.btnAddFile);
			this.Controls.Add(this.chkImportLast);
			this.Controls.Add(this.lblVolIdentifier);
			this.Controls.Add(this.prgTotal);
			this.Controls.Add(this.sbrStatus);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnWriteDisc);
			this.Controls.Add(this.pnlTree);
			this.Controls.Add(this.cboDevices);
			this.Controls.Add(this.cboWriteSpeed);
			this.Controls.Add(this.lblRecorder);
			this.Controls.Add(this.lblWriteSpeed);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.Icon = ((System.Drawing.Icon) (resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.Menu = this.MainMenu1;
			this.Name = "frmMain";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "DynamicDataWriter";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.frmMain_Closing);
			this.Load += new System.EventHandler(this.frmMain_Load);
			((System.ComponentModel.ISupportInitialize) (this.StatusBarPanel1)).EndInit();
			((System.ComponentModel.ISupportInitialize) (this.StatusBarPanel2)).EndInit();
			((System.ComponentModel.ISupportInitialize) (this.StatusBarPanel3)).EndInit();
			this.pnlTree.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		#region "MAIN ENTRY POINT"
		
		[STAThread()]
		private static void Main()
		{
			Application.Run(new frmMain());
		}

		#endregion

		#region "PRIVATE VARIABLES"

		/// <summary>
		/// Starts false, so the window cannot be closed until EnableControls(true) has run in
		/// frmMain_Load.
		/// </summary>
		private bool _closeOK = false;
		private IDevice _device = null;
		private IFileLayout _fileLayout = null;
		private DVDEngine _dvdEngine = null;
		private IDynamicDataImage _dataImage = null;
		private Hashtable _hashFilesToWrite = null;
		/// <summary>
		/// Sum of the lengths of files queued through AddDynamicFileItem, in bytes. ResetImage sets
		/// it back to zero.
		/// </summary>
		private ulong _totalFileSize = 0;
		private long _totalFileCount = 0;
		private bool _cancelWrite = false;

		#endregion

		#region "DELEGATE HANDLERS FROM THE NMSDVD ENGINE"

		//ASSIGNING THE EVENT HANDLERS FOR THE NMSDVD ENGINE
		private void AssignDelegateHandlers()
		{
			// Delegate.Combine appends to any existing handlers. Calling this method a second time
			// would make every event run twice.
			_dataImage.FileLayout_OnLayoutResetEvent = (FileLayout_OnLayoutResetEventHandler)
				System.Delegate.Combine(_dataImage.FileLayout_OnLayoutResetEvent, new FileLayout_OnLayoutResetEventHandler(this.OnLayoutResetHandler));
			_dataImage.FileLayout_OnItemAddedEvent = (FileLayout_OnItemAddedEventHandler)
				System.Delegate.Combine(_dataImage.FileLayout_OnItemAddedEvent, new FileLayout_OnItemAddedEventHandler(this.OnItemAddedHandler));
			// The erase handlers are hooked on each selected device in cboDevices_SelectedIndexChanged.
		}

		private void OnItemAddedHandler(System.Object sender, FileLayout_DataItemEventArgs e)
		{
			//This method is called by the engine when a file item is added into the selected CD/DVD Image. You may be interested in
			//this event for the purpose of displaying a progress information during lengthy operations.  If there are
			//alot of items in a capsule, then the engine will raise this event for each item added.  Please note that
			//folders or empty files items are raised in the queue as well.  It is importtant that to determine what kind of file item
			//was rasied with e.DataItem.GetDataType method.  The object type returned correspond to the eFileItemListObjectType.
			//This event is not tied to a particular image ID, but all image IDs that are added to a composite capsule will raise this event.
			if (! e.dataItem.IsImported()) return;

			string sImagePath;
			System.Windows.Forms.ListViewItem lvItem;
			sImagePath = e.dataItem.GetImagePath();

			if (e.dataItem.IsFolder())
			{
				// Image index 1 is used for folders and 3 for files, both taken from ImageList1.
				lvItem = new System.Windows.Forms.ListViewItem(sImagePath, 1);
				lvItem.SubItems.Add("");
				lvItem.SubItems.Add(Convert.ToDateTime(e.dataItem.GetFileTime()).ToString());
				lvwImageFiles.Items.Add(lvItem);
			}
			else
			{
				lvItem = new System.Windows.Forms.ListViewItem(sImagePath, 3);
				// Same size format as AddDynmaicFileToListView, so imported and queued items look
				// alike.
				lvItem.SubItems.Add(String.Format("{0:###,###,##0.00} KB", e.dataItem.GetFileSize() / 1024.0));
				lvItem.SubItems.Add(Convert.ToDateTime(e.dataItem.GetFileTime()).ToString());
				lvwImageFiles.Items.Add(lvItem);
			}

			sbrStatus.Panels[0].Text = "Adding... " + e.dataItem.GetImagePath();
		}

		private void OnLayoutResetHandler(System.Object sender, ImageIDEventArgs e)
		{
			//This method is called by the engine by the Reset method of the Image FileLayout object.  This resets all the information held in the ImageFileLayout
			//and also any FileItems associated with its Members.  Alternatively user can call Reset method on this object in order to clear all information.
			ResetImage();
		}

		private void OnEraseStatusHandler(System.Object sender, OnEraseStatusEventArgs e)
		{
			//This method will be called by the NMSDVD engine while the device is erasing a disc.  This event will
			//or example you may want to update a progress bar to inform the user as to how long the operation will take.  To determine that the device is erasing the disc in the background with
			//the EraseDisc method call.  The method has a boolean argument that will denote whether to block or not. If passed as false, the erase operation
			//is call and return immediately and the device performs the erase on a separate thread.  The progress and status are returned through the event
			//received by the device.  We reccomend subscribing to device status event.  In the event handler, the delegate method is passed the arguments enabling
			//you to keep track of the erase progress or error if failed.  In some cases, an anonymous delegate can be created to perform the same function.  Please
			//consult the DIRECT X COM CSharpBurnDemo sample for an alternative way of handling this event using anonymous delegate.  Another alternative is to call the
			//EraseDisc method with the blocker argument false.  In this situation, the device will block until the erase operation is complete.  The return value will
			//be true if all went ok, false if not.  Since the erase takes place on the main calling thread, there is no need to keep track of the erase progress.

			//Check if we need to invoke this on the main UI thread.  This is because .NET asynchronous delegates are called on other than main threads and this can
			//cause problems when the delegate method modifies a UI control.

			if (this.InvokeRequired)
			{
				// Re-posts the same call onto the UI thread and returns, so the switch below runs
				// only once and only on that thread.
				OnEraseStatusEventHandler d = new OnEraseStatusEventHandler(OnEraseStatusHandler);
				this.Invoke(d, new object[]{sender, e});
				return;
			}

			switch (e.status)
			{
				//The device enters the reset mode at the beginning of the operation
				case OnEraseStatusEventArgs.eEraseStatusCode.ePerforming:
					sbrStatus.Panels[0].Text = "Erasing Disc...Please Wait!!";
					// mnuDeviceErase sets the 0..100 range of the progress values.
					prgTotal.Value = e.progress;
					// Controls stay disabled until eCompleted or eFailed re-enables them.
					EnableControls(false);
					break;

				//The device completed the erase operation
				case OnEraseStatusEventArgs.eEraseStatusCode.eCompleted:
					sbrStatus.Panels[0].Text = "Erase operation complete!!!";
					MessageBox.Show("Erase Completed!!!");
					EnableControls(true);
					break;

				//An error occured while erasing the disc.  Please call the OnEraseError event for additional information.
				case OnEraseStatusEventArgs.eEraseStatusCode.eFailed:
					sbrStatus.Panels[0].Text = "Error Erasing Disc!!!";
					EnableControls(true);
					break;

				//This event is raised repeatidly while eErasePerforming condition is occuring.
				//You can get an indication on how the device is progressing with the erase process.
				//In general, please expect that the erase process will start off slowly and then become faster as the process is completed.
				//Erase progress event order some drives will not raise a zero (0) value indicating the beginning of the operation.
				//You may want to add a default zero value based upon calculation of your own erase speed readings.
				case OnEraseStatusEventArgs.eEraseStatusCode.eProgress:
					prgTotal.Value = e.progress;
					break;
			}
		}

		private void OnEraseErrorHandler(System.Object sender, OnEraseErrorEventArgs e)
		{
			//The device rasies this event/delegate whenever a non recoverable error is encountered during the erase operation.  In other words
			//an error has occured during the erase operation.  If error occured, then erase will halt and the OnEraseStatus event or delegate
			//will be raised with the event argument OnEraseStatusEventArgs.Failed indicating the status of the operation.  At this point
			//you can determine the cause of the failure by the details received through the OnEraseError event.

			//Check if we need to invoke this on the main UI thread.  This is because .NET asynchronous delegates are called on other than main threads and this can
			//cause problems when the delegate method modifies a UI control.
			if (this.InvokeRequired)
			{
				// Same marshalling as OnEraseStatusHandler. The message box must be shown from the
				// UI thread.
				OnEraseErrorEventHandler d = new OnEraseErrorEventHandler(OnEraseErrorHandler);
				this.Invoke(d, new object[]{sender, e});
				return;
			}

			string sErrorMsg;
			sErrorMsg = string.Format("Device Error: ({0}) - {1}", e.error.GetDeviceErrorCode().ToString(), e.error.GetSenseErrorMsg());
			MessageBox.Show(sErrorMsg);
		}
		#endregion

		#region "VOID"
		private void EnableControls(bool bEnable)
		{
			//We disable all the controls so we don't disturb while all this is going on.  We do so at significant points in the sample..typically
			//when the user has initiated an operation, so it can carry on without interference.  Remember, this sample has only basic
			//erro checking and in practice, you may want to disable more controls in order from user interference and undesirable side effects.
			//Once the operation is completed, we re-enable the controls...depending on the bEnable value.
			mnuFile.Enabled = bEnable;
			// Without a writer there is no device for the device menu, the write or the import.
			mnuDevice.Enabled = bEnable && _device != null;
			cboDevices.Enabled = bEnable;
			cboWriteSpeed.Enabled = bEnable;
			btnWriteDisc.Enabled = bEnable && _device != null;
			chkImportLast.Enabled = bEnable && _device != null;
			txtVolumeID.Enabled = bEnable;
			lvwImageFiles.Enabled = bEnable;
			btnAddFile.Enabled = bEnable;
			btnAddFolder.Enabled = bEnable;
			// Cancel is always in the opposite state to every other control, so it can be used
			// only while an operation is running.
			btnCancel.Enabled = ! bEnable;
			_closeOK = bEnable;

			if (bEnable)
			{
				//re-enable the cursors to be the default
				this.Cursor = System.Windows.Forms.Cursors.Default;
			}
			else
			{
				//set the cursor into a wait hourglass state so the user gets an idea that the computer is busy doing something.
				this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
			}

			//Instruct the application to process all pending events
			Application.DoEvents();
		}

		private void LoadWriteSpeedCombo()
		{
			//We call this method, whenever the user has selected another device from
			//the dropdown device combo.  Each recorder is capable of recording at different speeds
			//The media type being used and its format (for example, DVD-r 4.7 GB) will also
			//determine which speeds a recorder is capable of writing.
			cboWriteSpeed.Items.Clear();

			//Must be refreshed by computer to get current information of media type since the last call to Refresh.  Design tip:  The device should
			//be refreshed after a disc has been inserted, ejected or recorded.
			_device.Refresh(false);

			//the GetWriteSpeedCount always returns zero before a Refresh() is called
			int nCount;
			nCount = _device.GetWriteSpeedCount();

			//Since vendors will provide different set of speeds depending on the drive make and model, we want to provide the user
			//with the option to select digital volume values (NMSDVD Convention) or MAX.  MAX leaves the control to the recorder to decide
			//what write speed to use with the loaded media.  In this way we dont have to check if Count = zero to determine if we need to treat it differently.
			if (nCount == 0)
			{
				//we have a special case where the drive returns a zero count for write speeds.  This token, means that the use would like to Max Speed
				cboWriteSpeed.Items.Add(new ValuePair("MAX", 0L));
			}
			else
			{
				short nNdx;
				uint lValue;
				double fSpeed;
				string sKey;

				for (nNdx=0;nNdx < nCount;nNdx++)
				{
					lValue = _device.GetWriteSpeedValue(nNdx);
					fSpeed = _device.CalculateDisplaySpeed(lValue);
					// The display speed is formatted with one decimal, for example "8.0x". The raw
					// value kept in the ValuePair is what gets written to WriteSpeed.
					sKey = string.Format("{0:N1}x", fSpeed);
					cboWriteSpeed.Items.Add(new ValuePair(sKey, lValue));
				}
			}
			//select the first entry as default
			if (cboWriteSpeed.Items.Count > 0)
			{
				// The first speed is preselected, so btnWriteDisc_Click can index Items by
				// SelectedIndex without getting -1 after a device has been chosen.
				cboWriteSpeed.SelectedIndex = 0;
			}
		}

		private void RecalcImageSize()
		{
			//Call after new files are added or removed from a capsule
			//Estimation of the data size for the CD/DVD burn
			sbrStatus.Panels[0].Text = string.Format("Data Image Size: {0:N2} MB", _totalFileSize / 1048576.0) ;
			// _totalFileSize is a ulong, so it is divided by 1048576.0 to keep the fraction of a
			// megabyte. For example, 1,572,864 bytes shows as "1.50 MB".
			sbrStatus.Panels[1].Text = "Files: " + _totalFileCount.ToString();
		}

		private void UpdateFreeSpace()
		{
			//we call this method when the use selects a device from the dropdown combo box
			_device.Refresh(true);
			uint lTotalBlocks;
			lTotalBlocks = _device.GetFreeSpaceBlocks(true);

			// Uses the same 2048-byte block figure as BlocksToSpaceString.
			sbrStatus.Panels[2].Text = "Free Space: " + BlocksToSpaceString(lTotalBlocks);
		}

		private string BlocksToSpaceString(long lBlocks)
		{
			//Utility routine used to format a string that describes the space usage of a CD or DVD
			ulong ulBytes;
			ulBytes = (ulong)lBlocks;
			// Each block counts as 2048 bytes. For example, 1000 blocks give 2,048,000 bytes,
			// which shows as "1.95 MB" after the division below.
			ulBytes *= 2048;
			string sDes;
			sDes = string.Format("{0:N2} MB", ulBytes / 1048576.0);    //divde by a megabyte to find the over all size
			return sDes;
		}

		private void ResetImage()
		{
			_hashFilesToWrite.Clear();
			_totalFileCount = 0;
			_totalFileSize = 0;
			lvwImageFiles.Items.Clear();

			//Know we want to see the Volume ID in the pad edit box
			txtVolumeID.Text = _dataImage.GetVolumeInfo().VolumeID;
			RecalcImageSize();
		}

		private void LoadDeviceCombo()
		{
			cboDevices.Items.Clear();
			short iNdx;

			//Interrogate each DVD physcial device on the system and perform bus resets on all devices to provide fully qualified information.
			for (iNdx=0;iNdx < _dvdEngine.GetDeviceCount();iNdx++)
			{
				IDevice device = _dvdEngine.GetDevice(iNdx);

				//Lets check to be sure it is a recorder
				if (device.IsWriter())
				{
					ValuePair item;
					item = new ValuePair(device.GetDeviceString(), device.GetDeviceIndex());
					cboDevices.Items.Add(item);
				}
			}

			if (cboDevices.Items.Count > 0)
			{
				//select the first loaded device in the combo for subsequent activies
				cboDevices.SelectedIndex = 0;
			}
		}

		private void DoImport()
		{
			if (! chkImportLast.Checked) return;

			//here we import the last burned session from the selected drive
			Application.DoEvents();

			//Be sure we get the lastest media information
			_device.Refresh(true);

			//We need to know if we have a disc loaded in the recorder
			IDiscInfo discInfo;
			discInfo = _device.GetDiscInfo();

			// With no disc loaded the import is skipped silently, with no message.
			if (discInfo.GetMediaType() == IDiscInfo.eMediaType.eNoDisc)
			{
				return;
			}

			sbrStatus.Panels[0].Text = "Importing Previous Session...";

			//Parameters are the device, the volume type, and RFU bitmask flags should be zero for now
			if (!  _dataImage.ImportDiscSession(_device, IDataImage.eVolumeType.eiso9660, 0))
			{
				return;
			}

			//Dont forget to update the image vol id after the selective import
			txtVolumeID.Text = _dataImage.GetVolumeInfo().VolumeID;
			RecalcImageSize();
		}

		#endregion

		#region "FUNCTIONS"
		private bool CheckWriteDisc()
		{
			//we check if the device supports writing, has media inserted and if
			//the media loaded as enough free space to accomodate the amount of data in our CD/DVD image
			_device.Refresh(true);

			IDiscInfo discInfo;
			discInfo = _device.GetDiscInfo();

			// A closed disc is refused as well as an empty drive, because new files can only be
			// appended to an open disc.
			if (discInfo.GetMediaType() == IDiscInfo.eMediaType.eNoDisc || (! discInfo.IsOpen()))
			{
				MessageBox.Show("Please Insert Writable Media before continuing!");
				return false;
			}

			ulong ulFreeSpace;
			// Free space in bytes is free blocks times the image block size, compared against the
			// summed length of the queued files. Imported items are not included in
			// _totalFileSize.
			ulFreeSpace = _device.GetFreeSpaceBlocks(true) * _dataImage.GetBlockSize();

			if (ulFreeSpace < _totalFileSize)
			{
				string sMessage = String.Format("Free Space on the loaded disc is  {0:N2} MB!" +
					"This data image requires  {1:N2} MB of Free Space!", ulFreeSpace / 1048576.0, _totalFileSize / 1048576.0);

				MessageBox.Show(sMessage);
				return false;
			}
			return true;
		}

		private string GetWriteErrorMsg(IWriteError error, uint lImageID)
		{
			// We want to construct a message sequence that describes detailed information about what kind of error
			// occured while writing
			string sMessage;

			IWriteError.eWriteErrorCode errorCode = error.GetWriteErrorCode();
			switch (errorCode)
			{
                //One of the devices has failed
				case IWriteError.eWriteErrorCode.eWriteDeviceError:
					IDeviceError deviceError = error.GetDeviceError();
					sMessage = string.Format("Device Error: ({0}) {1}\n{2} - {3}", deviceError.GetDeviceErrorCode().ToString(), deviceError.GetErrorContextMsg(), deviceError.GetSenseErrorMsg(), deviceError.GetSenseString());
					break;
				//An error is encountered while trying to open the output file.
				case IWriteError.eWriteErrorCode.eWriteImageFileError:
					IFileError fileError = error.GetFileError();
					sMessage = string.Format("Output File Error: ({0}) {1}\nPath: %{2}", fileError.GetFileErrorCode().ToString(), fileError.GetErrorMsg(), fileError.GetFileName());
					break;
				//An error is encountered while trying to copy a file to the destination volume.
				case IWriteError.eWriteErrorCode.eWriteSourceFileError:
					fileError = error.GetFileError();
					sMessage = string.Format("Source File Error: ({0}) {1}\nPath: %{2}", fileError.GetFileErrorCode().ToString(), fileError.GetErrorMsg(), fileError.GetFileName());
					break;
				case IWriteError.eWriteErrorCode.eWriteSystemError:
					sMessage = string.Format("System Error: ({0}) - {1}.", error.GetSystemErrorCode().ToString(), error.GetErrorMsg());
					break;
				default:
					sMessage = string.Format("Write Error: ({0}) - {1}", error.GetWriteErrorCode().ToString(), error.GetErrorMsg());
					break;
			}

			return sMessage;
		}
		#endregion

		#region "EVENT HANDLERS"

		//EXIT MENU COMMAND
		private void mnuFileExit_Click(object sender, System.EventArgs e)
		{
			Close();
		}

		//EJECTS THE DISC
		private void mnuDeviceEject_Click(object sender, System.EventArgs e)
		{
			_device.Eject(true);
		}

		//CLOSES THE TRAY
		private void mnuDeviceCloseTray_Click(object sender, System.EventArgs e)
		{
			_device.Load(true);
		}

		//CANCELS THE WRITE
		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			_cancelWrite = true;
		}

		//WRITES THE DYNAMIC FILES TO THE DISC
		private void btnWriteDisc_Click(object sender, System.EventArgs e)
		{
			//Be sure the loaded media can take the image
			if (! CheckWriteDisc()) return;

			//Set up the image from the user's choices
			_dataImage.GetVolumeInfo().VolumeID = txtVolumeID.Text;
			// The same image ID is used for every write.
			_dataImage.ImageID = 1;

			ValuePair item;
			// Relies on a speed entry being selected. LoadWriteSpeedCombo always adds at least one
			// entry and selects it.
			item = (ValuePair) cboWriteSpeed.Items[cboWriteSpeed.SelectedIndex];
			_dataImage.WriteSpeed = (uint)item.Value;

			//Use buffer underrun protection when the device supports it
			_dataImage.BufferProtect = _device.IsFeatureSupported(IDevice.eFeatures.eBufferUnderrunFree);
			// Incremental mode writes each file into the open session as it goes, with no staging
			// area.
			_dataImage.DynamicWriteMode = IDynamicDataImage.eDynamicWriteMode.eIncremental;

			WriteDisc();
		}

		//WINDOW CLOSED EVENT HANDLER
		private void frmMain_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Closing is refused whenever _closeOK is false. EnableControls sets it to match its
			// argument, and mnuDeviceErase sets it to false while an asynchronous erase runs.
			e.Cancel = ! _closeOK;
		}

		//WINDOW LOAD EVENT HANDLER..BEST PLACE TO INITIALIZE THE NMSDVD ENGINE
		private void frmMain_Load(object sender, System.EventArgs e)
		{
			//Creates, builds up, and initializes the underlying NMSDVD engine
			_dvdEngine = new DVDEngine();
			Text = string.Format("DynamicDataWriter (C#) NMSDVD Burning SDK for .NET - Version {0}", _dvdEngine.GetVersion());

			//Attemmpting to initialize the NMSDVD engine for use in the program...your call will allow you to check if that is not possible and talk how best to proceed
			//We send the init call with dynamic load flag false...essentially causing us to only detect CD/DVD device that are optical only.
			bool bInitialized;
			bInitialized = _dvdEngine.Initialize(false);

			if (! bInitialized)
			{
				MessageBox.Show("Devices Cannot be initialized...Contact support!");
				// Closing is refused until _closeOK is set.
				_closeOK = true;
				Close();
				Application.Exit();
				return;
			}
			
			//load up the combo box with a list of recorders that were detected on your computer system
			LoadDeviceCombo();

			//the listview with the icons will associate the image file items with the image list listed here
			lvwImageFiles.SmallImageList = ImageList1;
			
			//activate the controls
			EnableControls(true);
			
			//obtain an instance of a dynamic data image
			_dataImage = _dvdEngine.CreateDynamicDataImage();			
			
			//obtain the file layout object
			_fileLayout = _dataImage.GetFileLayout();
			
			//The type of image that will be output..see enumeration eDataVolumeType
			_dataImage.VolumeType = IDataImage.eVolumeType.eRockRidgeAndJoliet;
			
			//The ISO level *for NAV type OS, always User eIso9660Level1 *see eISOLevel
			_dataImage.ISOLevel = IDataImage.eISOLevel.eIso9660Level2;
			
			//We want to keep the file time values of files added to an image
			_dataImage.UseFileDates = true;
			
			//We hash all the FileItem objects we create in this sample...they are used to keep the ImageFilePath values
			//of the files and folders added to the image.
			_hashFilesToWrite = new Hashtable();

			//Assigns the delegate handlers so we receive events from the engine
			AssignDelegateHandlers();

			//optional: We want to make sure the layout is empty so we receive our own event sequence the first time around.
			_fileLayout.ResetLayout();
		}

		//REFRESHES THE DEVICE INFORMATION..I.E. AVAIL SPACE
		private void cboDevices_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			//we respond whenever the user elects to select another device
			ValuePair item;
			item = (ValuePair) cboDevices.Items[cboDevices.SelectedIndex];
			// The combo holds the engine's device index, stored by LoadDeviceCombo, not the combo
			// position. Non-writers are skipped there, so the two can differ.
			_device = _dvdEngine.GetDevice((short)item.Value);
			// Each drive has its own erase events, so the newly selected one gets the handlers.
			// They are removed first, so a drive selected again runs each handler only once.
			_device.OnEraseStatusEvent -= OnEraseStatusHandler;
			_device.OnEraseStatusEvent += OnEraseStatusHandler;
			_device.OnEraseErrorEvent -= OnEraseErrorHandler;
			_device.OnEraseErrorEvent += OnEraseErrorHandler;

			//action: update the free space of the media inserted
			UpdateFreeSpace();

			//action: load the write speed combobox
			LoadWriteSpeedCombo();

			//action: Try to import the last session produced
			DoImport();
		}

		//ADDS A FILE
		private void btnAddFile_Click(object sender, System.EventArgs e)
		{
			//Add a file and set the image path to the CD/DVD
			try
			{
				OpenFileDialog dlg;
				dlg = new OpenFileDialog();
				dlg.Title = "Add File to Image...";

				//return if the user cancelled on the dialog
				if (dlg.ShowDialog() == DialogResult.Cancel) return;

				//Obtain the full path from the dialog
				string sFullPath;
				sFullPath = dlg.FileName;

				//We need to know more information about the file
				System.IO.FileInfo fileInfo;
				fileInfo = new System.IO.FileInfo(sFullPath);

				//Set the image path to be the same, without the physical drive, in this example.  Also, we want the resulting CD/DVD
				//to have the file right off the root..since the user did select the file and isnt part of a hierarchy.
				string sImagePath;
				// A single file always goes in the disc root. For example, C:\docs\a.txt becomes
				// \a.txt.
				sImagePath = "\\" + fileInfo.Name;

				//We use an internal method to help consolidate the duties of dealing with dynamic files, and make further examples easier to add in the future
				AddDynamicFileItem(sFullPath, sImagePath);

				//update the statistics
				RecalcImageSize();
			}
			catch
			{
				MessageBox.Show("Error selecting file!");
			}
		}

		//ADDS A FOLDER AND ITS CONTENTS
		private void btnAddFolder_Click(object sender, System.EventArgs e)
		{
			folderBrowserDialog1.ShowNewFolderButton = false;
			folderBrowserDialog1.Description = "Select a files in a folder to add to the CD/DVD image...";

			if (folderBrowserDialog1.ShowDialog() != DialogResult.OK) return;

			string sFullPath;
			sFullPath = folderBrowserDialog1.SelectedPath;

			// An empty selected path is rejected before DirectoryInfo is built from it.
			if (sFullPath.Length == 0)
			{
				MessageBox.Show("Could not add Folder contents to Image.");
				return;
			}

			System.IO.DirectoryInfo di;
			di = new System.IO.DirectoryInfo(sFullPath);

			string sImagePath;
			// GetFiles without a search option returns only the folder's top-level files, so
			// subfolders are not added.
			foreach (System.IO.FileInfo file in di.GetFiles())
			{
				//The image path is the same...but we want the file to be off the root..this is up to the author of the sample
				sImagePath = "\\" + di.Name + "\\" + file.Name;
				AddDynamicFileItem(file.FullName, sImagePath);
			}

			//update the statistics
			RecalcImageSize();
		}

		//WILL DO AN IMPORT
		private void chkImportLast_CheckedChanged(object sender, System.EventArgs e)
		{
			DoImport();
		}

		//PERFORMS A QUICK ERASE
		private void mnuDeviceErase(object sender, System.EventArgs e)
		{
			//We call this method whenever the user wants to erase, through the DEVICE | ERASE menu command.  The user will have to insert
			//a re-writable disc (CD/DVD) in order to proceed.
			//Consult the GDT_Erase example sample for an additional approach to using the erase meethod.
			
			//We re-instrospect the device to be sure to have the latest data
			_device.Refresh(false);
			
			//Obtain the inserted media is re-writable
			IDiscInfo discInfo;
			discInfo = _device.GetDiscInfo();
			IDiscInfo.eMediaType eType;
			eType = discInfo.GetMediaType();
			
			//Check if a disc is loaded
			if (eType == IDiscInfo.eMediaType.eNoDisc)
			{
				MessageBox.Show("No Media Loaded.");
				return;
			}
			
			//Check if the inserted disc is a rewritable
			if (! discInfo.IsErasable())
			{
				MessageBox.Show("The current media is not re-writable.");
				return;
			}

			//Check if the device supports some form of erasing
			bool bFlag = false;

			//enumerates the write device feature set, determine if certain features are supported by the device
			if (_device.IsFeatureSupported(IDevice.eFeatures.eDVD_RW_RestrictedOverwrite) && eType == IDiscInfo.eMediaType.eDVD_RW)
			{
				bFlag = true;
			}

			if (_device.IsFeatureSupported(IDevice.eFeatures.eDVD_ROM_RAM_ForceQuickErase) && eType == IDiscInfo.eMediaType.eDVD_PlusRW)
			{
				bFlag = true;
			}

			if (_device.IsFeatureSupported(IDevice.eFeatures.eCDR_Erase) && eType == IDiscInfo.eMediaType.eCDR)
			{
				bFlag = true;
			}

			if (_device.IsFeatureSupported(IDevice.eFeatures.eCDRW_Erase) && eType == IDiscInfo.eMediaType.eCDRW)
			{
				bFlag = true;
			}

			if (_device.IsFeatureSupported(IDevice.eFeatures.eDVD_RW_DL_Erase_Overwrite) && eType == IDiscInfo.eMediaType.eDVD_PlusRW_DL)
			{
				bFlag = true;
			}

			//none of the above features are supported
			if (! bFlag)
			{
				MessageBox.Show("Selected drive does not support re-writable discs of this format.");
				return;
			}

			//The erase speed should equal the values for write speed.  We provide GetMaxWriteSpeed method to get an appropriate value from the engine.

			//OPTION 1:  Pre-Reset the device by using _device.ResetDevice() which provides for a clean slate.  The ResetDevice call will block and return once the command has completed.
			//This approach is optional, if you wish to be sure that the device is synchronized before the erase.  Please Remember that its is normal for
			//the device to report idle while being in use as an optical recorder.  If you reset the device, please remember to introspect or populate the device again.

			//OPTION 2:  Call erase and return immediately...device will continue to erase in the background.  Your application code can then check the
			//progress while the erase continues and monitor the return status.  Progress is reported through the Status Event.

			//The device status codes is reported throug the event handler _device.OnEraseStatusEvent
			//The device error codes is reported throug the event handler _device.OnEraseErrorEvent

			//NOTE: be sure to introspect the device with Refresh, after the operation completes in order to ensure the latest data is harvested.

			//We passed in true for the return immediately argument, so we can watch the ProgressBar
			// A write leaves its file count as the range, and Value throws outside the range.
			prgTotal.Maximum = 100;
			if (! _device.EraseDisc(true, _device.GetMaxWriteSpeed()))
			{
				//The engine would not initiate the erase process
				MessageBox.Show("Could not start Erase operation!!!");
				// A failed start leaves no erase running, so closing is allowed again.
				_closeOK = true;
				return;
			}

			//The EraseDisc is in process..we don't allow the app to close..
			_closeOK = false;
		}

		#endregion

		#region "COMMON METHODS"

		private void mnuFileClear_Click(object sender, System.EventArgs e)
		{
			//PULLS THE NMS ENGINE FILE LAYOUT OBJECT FROM UNDER THE DYNAMIC IMAGE AND CALLS RESET
			Application.DoEvents();
			// ResetLayout raises OnLayoutResetHandler, which clears the queued files, the counts
			// and the list view, and reloads the volume ID.
			_fileLayout.ResetLayout();
		}

		private void WriteDisc()
		{
			//A complete example of dynamic image burning demonstrating using the NMSDVD engine IDynamicDataImage interface and IDynamicDataWriter interface
			//Remember, dynamic images allows you to write individial files to the device without ever having to touch a staging area or file layout.
			
			bool bFileError = false;
			bool bCloseError = false;
			string sErrorMsg = "";
			string sFileErrorMsg = "";
			string sCloseErrorMsg = "";
			string sMsg;
			
			//Unlike a write disc operation, the recorder will open the session, write the file and them close it.  Repeat until we are done writing.
			
			//We set the global member to false..in case the operation is cancelled and we break out of the write
			_cancelWrite = false;
			
			//Disable the controls..only allow cancel
			EnableControls(false);
			
			//We start off by opening the dynamic image session..
			sbrStatus.Panels[0].Text = "Opening Session...";
			// Lets the status text repaint before the blocking open call.
			Application.DoEvents();
			
			//Use the instance of the Dynamic Image interface to open the dynamic write session..one time
			if (! _dataImage.OpenDiscSession(_device))
			{
				//We pull the error code back..and construct a message string for a message box later.
				//Each operation sets the error code and you will need to obtain these via that manner
				sErrorMsg = GetWriteErrorMsg(_dataImage.GetWriteError(), _dataImage.ImageID);
				MessageBox.Show("Error opening dynamic session:\n" + sErrorMsg);
				
				//return back to the caller
				EnableControls(true);
				return;
			}

			sbrStatus.Panels[0].Text = "Writing dynamic files...";
			Application.DoEvents();
			prgTotal.Minimum = 0;
			// One progress step per queued file, so Maximum is the hashtable count.
			prgTotal.Maximum = _hashFilesToWrite.Count;
			prgTotal.Value = 0;

			//Write all the dynamic files we previously setup			
			foreach (FileItem fileItem in _hashFilesToWrite.Values)
			{
				//Write the dynamic file
				if (! WriteDynamicFile(fileItem))
				{
					sFileErrorMsg = GetWriteErrorMsg(_dataImage.GetWriteError(), _dataImage.ImageID);
					bFileError = true;
					break;
				}
				// Update the progress bar
				prgTotal.Value = prgTotal.Value + 1;
				
				//This allows a break out in the event that the user cancelled...INETERNAL DESIGN
				if (_cancelWrite) break;
			}

			sbrStatus.Panels[0].Text = "Closing the dynamic session...";
			Application.DoEvents();
			
			//Close the session
			if (! _dataImage.CloseDiscSession(false))
			{
				bCloseError = true;
				sCloseErrorMsg = GetWriteErrorMsg(_dataImage.GetWriteError(), _dataImage.ImageID);
			}

			Application.DoEvents();

			//Inform the user of the status..the current book keeping structure of this sample dosen't actually remove files even though
			//they were written to the device if one of the steps failed because of a drive error.
			if (bFileError)
			{
				sbrStatus.Panels[0].Text = "Error writing dynamic files...";
				sMsg = "Error writng the dynamically created file: \r\n" + sFileErrorMsg;
				MessageBox.Show(sMsg);
			}
			else if (bCloseError)
			{
				sbrStatus.Panels[0].Text = "Error closing the dynamic session...";
				sMsg = "Error closing the dynamic session: \r\n" + sCloseErrorMsg;
				MessageBox.Show(sMsg);
			}
			else if (_cancelWrite)
			{
				sbrStatus.Panels[0].Text = "Cancelled...";
				MessageBox.Show("Write was cancelled!");
			}
			else
			{
				sbrStatus.Panels[0].Text = "Completed!";
				MessageBox.Show("Write is completed!");
			}

			EnableControls(true);
		}

		private bool WriteDynamicFile(FileItem fileItem)
		{
			//Creates a dynamc file in the session (which is why they are done one at a time) and then writes the data from the source file being copied.
			//The IDynamic WRITER interface is what actually is used behind the scenes to perform the commands on the SCIP engine level.

			//This is where the file item's image path is what gets added to the capsule (and eventually the image).  The Sourece path is where to read the data from.
			
			fileItem.DataItem = _dataImage.CreateDataFile(fileItem.ImageFilePath, fileItem.FileTime);

			// Returning false here makes WriteDisc stop the loop and report the image's last write
			// error.
			if (fileItem.DataItem == null) return false;

			//write out the data...this is where we actually read the source file's data from the disk
			if (! WriteDynamicFileData(fileItem)) return false;

			//Finish things up
			if (! _dataImage.CloseDataFile(fileItem.DataItem)) return false;

			return true;
		}

		private bool WriteDynamicFileData(FileItem fileItem)
		{
			//Copies the contents of the file item's source file to the dynamic image file
			byte[] pBuffer  = new byte[4096];
			long lResult, lReadBytes;
			long lCntOffset;
			long lSize;
			
			//Setup the variables...
			lCntOffset = 0;
			lSize = fileItem.FileSize;
			lReadBytes = lSize;
			// The first chunk is at most 4096 bytes. For example, a 10,000-byte file is written as
			// 4096, 4096 and 1808 bytes. A zero-length file never enters the loop, so its data
			// file is created and closed with no data.
			lResult = (lReadBytes > 4096) ? 4096 : lReadBytes;
			
			//UI update...
			sbrStatus.Panels[0].Text = "Writing - " + fileItem.SourceFilePath;
			
			//read the data from the source file and copy it to the dynamic file we setup
			System.IO.FileStream stream = new System.IO.FileStream(fileItem.SourceFilePath, System.IO.FileMode.Open, System.IO.FileAccess.Read);
			System.IO.BinaryReader reader = new System.IO.BinaryReader(stream);
			
			while (lResult>0)
			{
				pBuffer = reader.ReadBytes((int)lResult);
				// A failed chunk ends the file; WriteDisc reports the image's write error.
				if (! _dataImage.WriteDataFile(fileItem.DataItem, pBuffer, (uint)lResult))
				{
					reader.Close();
					stream.Close();
					return false;
				}
				
				//Update the count.
				lCntOffset += lResult;
				// The remaining byte count is derived from the recorded size, not from what
				// ReadBytes actually returned.
				lReadBytes = lSize - lCntOffset;
				
				//Since this writes to a session and not a staging area, there is no
				//data position information present.
				lResult = lReadBytes;
				lResult = (lResult > 4096) ? 4096 : lResult;
				
				//Quick and dirty design to allow the user to cancel the operation..not part
				//of any session handling or anything, just breaks the sample out and cancels the write.
				if (_cancelWrite) break;
				
				//UI update
				sbrStatus.Panels[1].Text = string.Format("{0:0000000000} of {1:0000000000} Written", lCntOffset, lSize);
				// DoEvents lets the status bar repaint and lets a Cancel click set _cancelWrite
				// between chunks.
				Application.DoEvents();
			}
			reader.Close();
			stream.Close();
			
			return true;
		}

		private void AddDynamicFileItem(string sSourcePath, string sImagePath)
		{
			//We want to be able to add multiple files or folder but not have them written to the image file in the layout
			//but also not add all files into the regular ListView. The reason for this is performance.  Please note that for a larger group
			//of files, hashing is inappropriate approach.  Since the FileItem is added to the collection before it is sent to AddItem, we will not
			//receive the events that the user added a new file.  In fcat, we have disabled the listview memeber to do adding manually.

			// A file already queued (the same folder added again) is not queued twice.
			if (_hashFilesToWrite.ContainsKey(sSourcePath)) return;

			//Create the item
			FileItem fileItem;
			System.IO.FileInfo fileInfo;
			fileInfo = new System.IO.FileInfo(sSourcePath);
						
			//SourceFilePath, ImageFilePath, FileTime, FileSize
			fileItem = new FileItem(sImagePath, sSourcePath, fileInfo.CreationTime, fileInfo.Length);

			//Hash the file
			_hashFilesToWrite.Add(sSourcePath, fileItem);
			
			//Add it to the ListView
			AddDynmaicFileToListView(fileItem);
			
			//We use these global members to determine how big a data will be written for the image
			_totalFileSize += (ulong)fileItem.FileSize;
			_totalFileCount += 1;
		}

		private void AddDynmaicFileToListView(FileItem fileItem)
		{
			//This method adds the FileItem to the ListView at the center of the form
			System.Windows.Forms.ListViewItem lv;
			lv = lvwImageFiles.Items.Add(fileItem.ImageFilePath, 3);
			// Shown in kilobytes, computed by dividing the byte size by 1024.
			lv.SubItems.Add(String.Format("{0:###,###,##0.00} KB", fileItem.FileSize / 1024.0));
			lv.SubItems.Add(fileItem.FileTime.ToString());
		}
	}

	#endregion
}

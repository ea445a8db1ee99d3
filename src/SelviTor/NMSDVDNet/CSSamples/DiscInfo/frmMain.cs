/*
 * Shows the state of a disc in a writer drive. On load, the form creates and initializes the disc
 * engine and lists its writer devices in the combo. Selecting an entry raises
 * SelectedIndexChanged, which stores the chosen device in m_Device and calls PopulateDiscInfo.
 * That method refreshes the device, fills the status, media, session and space labels, and then
 * calls PopulateTrackInfo to build the session and track tree. The menu commands and the Refresh
 * button all act on m_Device and do nothing while it is still null.
 */
#region Using Directives

using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using SelviTor.Utilities;

#endregion

namespace SelviTor.NMSDVDNet.CSSamples.DiscInfo
{
	public class frmMain : System.Windows.Forms.Form
	{
		#region Component Designer Generated Code

		/// <summary>
		/// Created in frmMain_Load and used for device enumeration, device lookup on selection, and
		/// the erase dialog.
		/// </summary>
		DVDEngine m_DVDEngine;
		/// <summary>
		/// The device shown on screen. It stays null until the first combo selection, which is why
		/// every handler that uses it checks for null first.
		/// </summary>
		IDevice m_Device;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		public System.Windows.Forms.MenuItem mnuDeviceEject;
		/// <summary>
		/// Cleared at the start of PopulateDiscInfo and rebuilt by PopulateTrackInfo on each
		/// refresh or device change.
		/// </summary>
		internal System.Windows.Forms.TreeView tvwDiscContent;
		public System.Windows.Forms.ComboBox cboDevices;
		public System.Windows.Forms.Label lblDevice;
		public System.Windows.Forms.Label lblDiscContent;
		public System.Windows.Forms.Label lblValuePhysicalUsedSpace;
		public System.Windows.Forms.Label lblFreeSpace;
		public System.Windows.Forms.Label lblDiscStatus;
		public System.Windows.Forms.Label lblUsedSpace;
		public System.Windows.Forms.MenuItem mnuFile;
		public System.Windows.Forms.MenuItem mnuFileExit;
		public System.Windows.Forms.Label lblCapacity;
		public System.Windows.Forms.Label lblValueDiscStatus;
		public System.Windows.Forms.Label lblValuePhysicalFreeSpace;
		public System.Windows.Forms.Label lblValueCDDiscType;
		public System.Windows.Forms.Label lblValueLastSessionStatus;
		public System.Windows.Forms.MainMenu MainMenu1;
		public System.Windows.Forms.MenuItem mnuDevice;
		public System.Windows.Forms.MenuItem mnuDeviceCloseTray;
		public System.Windows.Forms.MenuItem mnuDeviceErase;
		public System.Windows.Forms.Label lblValueSessions;
		public System.Windows.Forms.ToolTip ToolTip1;
		public System.Windows.Forms.Label lblValuePhysicalCapacity;
		public System.Windows.Forms.Label lblCDDiscType;
		public System.Windows.Forms.Label lblSessionStatus;
		public System.Windows.Forms.Label lblSessions;
		public System.Windows.Forms.Label lblMediaType;
		public System.Windows.Forms.Label lblValueMediaType;
		public System.Windows.Forms.Label lblValueLogicalCapacity;
		public System.Windows.Forms.Label lblValueLogicalUsedSpace;
		public System.Windows.Forms.Label lblValueLogicalFreeSpace;
		public System.Windows.Forms.Label lblPhysical;
		public System.Windows.Forms.Label lblLogical;
		public System.Windows.Forms.Label lblValueIsOpen;
		public System.Windows.Forms.Button btnRefresh;
		public System.Windows.Forms.Label lblIsOpen;

		/// <summary>
		/// Only the controls are built here. The engine and device work wait for the Load event.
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
			// Managed components are released only when called through Dispose(), not from the
			// finalizer path.
			if( disposing )
			{
				// The container is created in InitializeComponent, so this check covers a failure
				// before that point.
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( frmMain ) );
			this.mnuDeviceEject = new System.Windows.Forms.MenuItem();
			this.tvwDiscContent = new System.Windows.Forms.TreeView();
			this.cboDevices = new System.Windows.Forms.ComboBox();
			this.btnRefresh = new System.Windows.Forms.Button();
			this.lblDevice = new System.Windows.Forms.Label();
			this.lblDiscContent = new System.Windows.Forms.Label();
			this.lblValuePhysicalUsedSpace = new System.Windows.Forms.Label();
			this.lblFreeSpace = new System.Windows.Forms.Label();
			this.lblDiscStatus = new System.Windows.Forms.Label();
			this.lblUsedSpace = new System.Windows.Forms.Label();
			this.mnuFile = new System.Windows.Forms.MenuItem();
			this.mnuFileExit = new System.Windows.Forms.MenuItem();
			this.lblCapacity = new System.Windows.Forms.Label();
			this.lblValueDiscStatus = new System.Windows.Forms.Label();
			this.lblValuePhysicalFreeSpace = new System.Windows.Forms.Label();
			this.lblValueCDDiscType = new System.Windows.Forms.Label();
			this.lblValueLastSessionStatus = new System.Windows.Forms.Label();
			this.MainMenu1 = new System.Windows.Forms.MainMenu( this.components );
			this.mnuDevice = new System.Windows.Forms.MenuItem();
			this.mnuDeviceCloseTray = new System.Windows.Forms.MenuItem();
			this.mnuDeviceErase = new System.Windows.Forms.MenuItem();
			this.lblValueSessions = new System.Windows.Forms.Label();
			this.ToolTip1 = new System.Windows.Forms.ToolTip( this.components );
			this.lblValuePhysicalCapacity = new System.Windows.Forms.Label();
			this.lblCDDiscType = new System.Windows.Forms.Label();
			this.lblSessionStatus = new System.Windows.Forms.Label();
			this.lblSessions = new System.Windows.Forms.Label();
			this.lblMediaType = new System.Windows.Forms.Label();
			this.lblValueMediaType = new System.Windows.Forms.Label();
			this.lblValueLogicalCapacity = new System.Windows.Forms.Label();
			this.lblValueLogicalUsedSpace = new System.Windows.Forms.Label();
			this.lblValueLogicalFreeSpace = new System.Windows.Forms.Label();
			this.lblPhysical = new System.Windows.Forms.Label();
			this.lblLogical = new System.Windows.Forms.Label();
			this.lblValueIsOpen = new System.Windows.Forms.Label();
			this.lblIsOpen = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// mnuDeviceEject
			// 
			this.mnuDeviceEject.Index = 0;
			this.mnuDeviceEject.Text = "Eject";
			this.mnuDeviceEject.Click += new System.EventHandler( this.mnuDeviceEject_Click );
			// 
			// tvwDiscContent
			// 
			this.tvwDiscContent.Location = new System.Drawing.Point( 11, 201 );
			this.tvwDiscContent.Name = "tvwDiscContent";
			this.tvwDiscContent.Size = new System.Drawing.Size( 458, 135 );
			this.tvwDiscContent.TabIndex = 56;
			// 
			// cboDevices
			// 
			this.cboDevices.BackColor = System.Drawing.SystemColors.Window;
			this.cboDevices.Cursor = System.Windows.Forms.Cursors.Default;
			this.cboDevices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboDevices.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.cboDevices.ForeColor = System.Drawing.SystemColors.WindowText;
			this.cboDevices.Location = new System.Drawing.Point( 68, 7 );
			this.cboDevices.Name = "cboDevices";
			this.cboDevices.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.cboDevices.Size = new System.Drawing.Size( 264, 22 );
			this.cboDevices.TabIndex = 54;
			this.cboDevices.SelectedIndexChanged += new System.EventHandler( this.cboDevices_SelectedIndexChanged );
			// 
			// btnRefresh
			// 
			this.btnRefresh.BackColor = System.Drawing.SystemColors.Control;
			this.btnRefresh.Cursor = System.Windows.Forms.Cursors.Default;
			this.btnRefresh.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.btnRefresh.ForeColor = System.Drawing.SystemColors.ControlText;
			this.btnRefresh.Location = new System.Drawing.Point( 336, 5 );
			this.btnRefresh.Name = "btnRefresh";
			this.btnRefresh.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.btnRefresh.Size = new System.Drawing.Size( 81, 25 );
			this.btnRefresh.TabIndex = 29;
			this.btnRefresh.Text = "Refresh";
			this.btnRefresh.UseVisualStyleBackColor = false;
			this.btnRefresh.Click += new System.EventHandler( this.btnRefresh_Click );
			// 
			// lblDevice
			// 
			this.lblDevice.BackColor = System.Drawing.SystemColors.Control;
			this.lblDevice.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblDevice.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblDevice.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblDevice.Location = new System.Drawing.Point( 16, 10 );
			this.lblDevice.Name = "lblDevice";
			this.lblDevice.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblDevice.Size = new System.Drawing.Size( 48, 15 );
			this.lblDevice.TabIndex = 55;
			this.lblDevice.Text = "Device:";
			this.lblDevice.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// lblDiscContent
			// 
			this.lblDiscContent.BackColor = System.Drawing.SystemColors.Control;
			this.lblDiscContent.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblDiscContent.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblDiscContent.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblDiscContent.Location = new System.Drawing.Point( 14, 180 );
			this.lblDiscContent.Name = "lblDiscContent";
			this.lblDiscContent.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblDiscContent.Size = new System.Drawing.Size( 137, 17 );
			this.lblDiscContent.TabIndex = 53;
			this.lblDiscContent.Text = "Disc Content:";
			// 
			// lblValuePhysicalUsedSpace
			// 
			this.lblValuePhysicalUsedSpace.BackColor = System.Drawing.SystemColors.Control;
			this.lblValuePhysicalUsedSpace.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblValuePhysicalUsedSpace.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblValuePhysicalUsedSpace.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblValuePhysicalUsedSpace.Location = new System.Drawing.Point( 85, 135 );
			this.lblValuePhysicalUsedSpace.Name = "lblValuePhysicalUsedSpace";
			this.lblValuePhysicalUsedSpace.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblValuePhysicalUsedSpace.Size = new System.Drawing.Size( 176, 16 );
			this.lblValuePhysicalUsedSpace.TabIndex = 52;
			this.lblValuePhysicalUsedSpace.Text = "N/A";
			this.lblValuePhysicalUsedSpace.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// lblFreeSpace
			// 
			this.lblFreeSpace.BackColor = System.Drawing.SystemColors.Control;
			this.lblFreeSpace.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblFreeSpace.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblFreeSpace.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblFreeSpace.Location = new System.Drawing.Point( 5, 118 );
			this.lblFreeSpace.Name = "lblFreeSpace";
			this.lblFreeSpace.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblFreeSpace.Size = new System.Drawing.Size( 74, 16 );
			this.lblFreeSpace.TabIndex = 51;
			this.lblFreeSpace.Text = "Free Space:";
			this.lblFreeSpace.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// lblDiscStatus
			// 
			this.lblDiscStatus.BackColor = System.Drawing.SystemColors.Control;
			this.lblDiscStatus.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblDiscStatus.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblDiscStatus.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblDiscStatus.Location = new System.Drawing.Point( 7, 56 );
			this.lblDiscStatus.Name = "lblDiscStatus";
			this.lblDiscStatus.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblDiscStatus.Size = new System.Drawing.Size( 74, 16 );
			this.lblDiscStatus.TabIndex = 50;
			this.lblDiscStatus.Text = "Disc Status:";
			this.lblDiscStatus.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// lblUsedSpace
			// 
			this.lblUsedSpace.BackColor = System.Drawing.SystemColors.Control;
			this.lblUsedSpace.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblUsedSpace.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblUsedSpace.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblUsedSpace.Location = new System.Drawing.Point( 5, 135 );
			this.lblUsedSpace.Name = "lblUsedSpace";
			this.lblUsedSpace.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblUsedSpace.Size = new System.Drawing.Size( 74, 16 );
			this.lblUsedSpace.TabIndex = 49;
			this.lblUsedSpace.Text = "Used Space:";
			this.lblUsedSpace.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// mnuFile
			// 
			this.mnuFile.Index = 0;
			this.mnuFile.MenuItems.AddRange( new System.Windows.Forms.MenuItem[] {
            this.mnuFileExit} );
			this.mnuFile.Text = "File";
			// 
			// mnuFileExit
			// 
			this.mnuFileExit.Index = 0;
			this.mnuFileExit.Text = "Exit";
			this.mnuFileExit.Click += new System.EventHandler( this.mnuFileExit_Click );
			// 
			// lblCapacity
			// 
			this.lblCapacity.BackColor = System.Drawing.SystemColors.Control;
			this.lblCapacity.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblCapacity.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblCapacity.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblCapacity.Location = new System.Drawing.Point( 5, 152 );
			this.lblCapacity.Name = "lblCapacity";
			this.lblCapacity.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblCapacity.Size = new System.Drawing.Size( 74, 16 );
			this.lblCapacity.TabIndex = 48;
			this.lblCapacity.Text = "Capacity:";
			this.lblCapacity.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// lblValueDiscStatus
			// 
			this.lblValueDiscStatus.BackColor = System.Drawing.SystemColors.Control;
			this.lblValueDiscStatus.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblValueDiscStatus.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblValueDiscStatus.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblValueDiscStatus.Location = new System.Drawing.Point( 88, 56 );
			this.lblValueDiscStatus.Name = "lblValueDiscStatus";
			this.lblValueDiscStatus.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblValueDiscStatus.Size = new System.Drawing.Size( 125, 16 );
			this.lblValueDiscStatus.TabIndex = 47;
			this.lblValueDiscStatus.Text = "N/A";
			// 
			// lblValuePhysicalFreeSpace
			// 
			this.lblValuePhysicalFreeSpace.BackColor = System.Drawing.SystemColors.Control;
			this.lblValuePhysicalFreeSpace.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblValuePhysicalFreeSpace.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblValuePhysicalFreeSpace.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblValuePhysicalFreeSpace.Location = new System.Drawing.Point( 85, 118 );
			this.lblValuePhysicalFreeSpace.Name = "lblValuePhysicalFreeSpace";
			this.lblValuePhysicalFreeSpace.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblValuePhysicalFreeSpace.Size = new System.Drawing.Size( 176, 16 );
			this.lblValuePhysicalFreeSpace.TabIndex = 46;
			this.lblValuePhysicalFreeSpace.Text = "N/A";
			this.lblValuePhysicalFreeSpace.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// lblValueCDDiscType
			// 
			this.lblValueCDDiscType.BackColor = System.Drawing.SystemColors.Control;
			this.lblValueCDDiscType.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblValueCDDiscType.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblValueCDDiscType.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblValueCDDiscType.Location = new System.Drawing.Point( 341, 73 );
			this.lblValueCDDiscType.Name = "lblValueCDDiscType";
			this.lblValueCDDiscType.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblValueCDDiscType.Size = new System.Drawing.Size( 131, 16 );
			this.lblValueCDDiscType.TabIndex = 45;
			this.lblValueCDDiscType.Text = "N/A";
			// 
			// lblValueLastSessionStatus
			// 
			this.lblValueLastSessionStatus.BackColor = System.Drawing.SystemColors.Control;
			this.lblValueLastSessionStatus.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblValueLastSessionStatus.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblValueLastSessionStatus.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblValueLastSessionStatus.Location = new System.Drawing.Point( 341, 56 );
			this.lblValueLastSessionStatus.Name = "lblValueLastSessionStatus";
			this.lblValueLastSessionStatus.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblValueLastSessionStatus.Size = new System.Drawing.Size( 131, 16 );
			this.lblValueLastSessionStatus.TabIndex = 44;
			this.lblValueLastSessionStatus.Text = "N/A";
			// 
			// MainMenu1
			// 
			this.MainMenu1.MenuItems.AddRange( new System.Windows.Forms.MenuItem[] {
            this.mnuFile,
            this.mnuDevice} );
			// 
			// mnuDevice
			// 
			this.mnuDevice.Index = 1;
			this.mnuDevice.MenuItems.AddRange( new System.Windows.Forms.MenuItem[] {
            this.mnuDeviceEject,
            this.mnuDeviceCloseTray,
            this.mnuDeviceErase} );
			this.mnuDevice.Text = "Device";
			// 
			// mnuDeviceCloseTray
			// 
			this.mnuDeviceCloseTray.Index = 1;
			this.mnuDeviceCloseTray.Text = "Close Tray";
			this.mnuDeviceCloseTray.Click += new System.EventHandler( this.mnuDeviceCloseTray_Click );
			// 
			// mnuDeviceErase
			// 
			this.mnuDeviceErase.Index = 2;
			this.mnuDeviceErase.Text = "Erase...";
			this.mnuDeviceErase.Click += new System.EventHandler( this.mnuDeviceErase_Click );
			// 
			// lblValueSessions
			// 
			this.lblValueSessions.BackColor = System.Drawing.SystemColors.Control;
			this.lblValueSessions.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblValueSessions.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblValueSessions.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblValueSessions.Location = new System.Drawing.Point( 341, 40 );
			this.lblValueSessions.Name = "lblValueSessions";
			this.lblValueSessions.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblValueSessions.Size = new System.Drawing.Size( 131, 16 );
			this.lblValueSessions.TabIndex = 43;
			this.lblValueSessions.Text = "N/A";
			// 
			// lblValuePhysicalCapacity
			// 
			this.lblValuePhysicalCapacity.BackColor = System.Drawing.SystemColors.Control;
			this.lblValuePhysicalCapacity.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblValuePhysicalCapacity.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblValuePhysicalCapacity.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblValuePhysicalCapacity.Location = new System.Drawing.Point( 85, 152 );
			this.lblValuePhysicalCapacity.Name = "lblValuePhysicalCapacity";
			this.lblValuePhysicalCapacity.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblValuePhysicalCapacity.Size = new System.Drawing.Size( 176, 16 );
			this.lblValuePhysicalCapacity.TabIndex = 42;
			this.lblValuePhysicalCapacity.Text = "N/A";
			this.lblValuePhysicalCapacity.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// lblCDDiscType
			// 
			this.lblCDDiscType.BackColor = System.Drawing.SystemColors.Control;
			this.lblCDDiscType.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblCDDiscType.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblCDDiscType.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblCDDiscType.Location = new System.Drawing.Point( 220, 73 );
			this.lblCDDiscType.Name = "lblCDDiscType";
			this.lblCDDiscType.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblCDDiscType.Size = new System.Drawing.Size( 117, 16 );
			this.lblCDDiscType.TabIndex = 41;
			this.lblCDDiscType.Text = "CD Disc Type:";
			this.lblCDDiscType.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// lblSessionStatus
			// 
			this.lblSessionStatus.BackColor = System.Drawing.SystemColors.Control;
			this.lblSessionStatus.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblSessionStatus.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblSessionStatus.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblSessionStatus.Location = new System.Drawing.Point( 223, 56 );
			this.lblSessionStatus.Name = "lblSessionStatus";
			this.lblSessionStatus.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblSessionStatus.Size = new System.Drawing.Size( 117, 16 );
			this.lblSessionStatus.TabIndex = 40;
			this.lblSessionStatus.Text = "Last Session Status:";
			this.lblSessionStatus.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// lblSessions
			// 
			this.lblSessions.BackColor = System.Drawing.SystemColors.Control;
			this.lblSessions.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblSessions.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblSessions.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblSessions.Location = new System.Drawing.Point( 223, 40 );
			this.lblSessions.Name = "lblSessions";
			this.lblSessions.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblSessions.Size = new System.Drawing.Size( 117, 16 );
			this.lblSessions.TabIndex = 39;
			this.lblSessions.Text = "Number of Sessions:";
			this.lblSessions.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// lblMediaType
			// 
			this.lblMediaType.BackColor = System.Drawing.SystemColors.Control;
			this.lblMediaType.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblMediaType.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblMediaType.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblMediaType.Location = new System.Drawing.Point( 8, 40 );
			this.lblMediaType.Name = "lblMediaType";
			this.lblMediaType.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblMediaType.Size = new System.Drawing.Size( 74, 16 );
			this.lblMediaType.TabIndex = 38;
			this.lblMediaType.Text = "Media Type:";
			this.lblMediaType.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// lblValueMediaType
			// 
			this.lblValueMediaType.BackColor = System.Drawing.SystemColors.Control;
			this.lblValueMediaType.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblValueMediaType.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblValueMediaType.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblValueMediaType.Location = new System.Drawing.Point( 88, 40 );
			this.lblValueMediaType.Name = "lblValueMediaType";
			this.lblValueMediaType.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblValueMediaType.Size = new System.Drawing.Size( 125, 16 );
			this.lblValueMediaType.TabIndex = 37;
			this.lblValueMediaType.Text = "N/A";
			// 
			// lblValueLogicalCapacity
			// 
			this.lblValueLogicalCapacity.BackColor = System.Drawing.SystemColors.Control;
			this.lblValueLogicalCapacity.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblValueLogicalCapacity.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblValueLogicalCapacity.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblValueLogicalCapacity.Location = new System.Drawing.Point( 274, 152 );
			this.lblValueLogicalCapacity.Name = "lblValueLogicalCapacity";
			this.lblValueLogicalCapacity.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblValueLogicalCapacity.Size = new System.Drawing.Size( 178, 16 );
			this.lblValueLogicalCapacity.TabIndex = 36;
			this.lblValueLogicalCapacity.Text = "N/A";
			this.lblValueLogicalCapacity.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// lblValueLogicalUsedSpace
			// 
			this.lblValueLogicalUsedSpace.BackColor = System.Drawing.SystemColors.Control;
			this.lblValueLogicalUsedSpace.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblValueLogicalUsedSpace.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblValueLogicalUsedSpace.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblValueLogicalUsedSpace.Location = new System.Drawing.Point( 274, 135 );
			this.lblValueLogicalUsedSpace.Name = "lblValueLogicalUsedSpace";
			this.lblValueLogicalUsedSpace.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblValueLogicalUsedSpace.Size = new System.Drawing.Size( 178, 16 );
			this.lblValueLogicalUsedSpace.TabIndex = 35;
			this.lblValueLogicalUsedSpace.Text = "N/A";
			this.lblValueLogicalUsedSpace.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// lblValueLogicalFreeSpace
			// 
			this.lblValueLogicalFreeSpace.BackColor = System.Drawing.SystemColors.Control;
			this.lblValueLogicalFreeSpace.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblValueLogicalFreeSpace.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblValueLogicalFreeSpace.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblValueLogicalFreeSpace.Location = new System.Drawing.Point( 274, 118 );
			this.lblValueLogicalFreeSpace.Name = "lblValueLogicalFreeSpace";
			this.lblValueLogicalFreeSpace.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblValueLogicalFreeSpace.Size = new System.Drawing.Size( 178, 16 );
			this.lblValueLogicalFreeSpace.TabIndex = 34;
			this.lblValueLogicalFreeSpace.Text = "N/A";
			this.lblValueLogicalFreeSpace.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// lblPhysical
			// 
			this.lblPhysical.BackColor = System.Drawing.SystemColors.Control;
			this.lblPhysical.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblPhysical.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblPhysical.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblPhysical.Location = new System.Drawing.Point( 85, 99 );
			this.lblPhysical.Name = "lblPhysical";
			this.lblPhysical.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblPhysical.Size = new System.Drawing.Size( 158, 17 );
			this.lblPhysical.TabIndex = 33;
			this.lblPhysical.Text = "Physical:";
			// 
			// lblLogical
			// 
			this.lblLogical.BackColor = System.Drawing.SystemColors.Control;
			this.lblLogical.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblLogical.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblLogical.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblLogical.Location = new System.Drawing.Point( 274, 99 );
			this.lblLogical.Name = "lblLogical";
			this.lblLogical.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblLogical.Size = new System.Drawing.Size( 158, 17 );
			this.lblLogical.TabIndex = 32;
			this.lblLogical.Text = "Logical:";
			// 
			// lblValueIsOpen
			// 
			this.lblValueIsOpen.BackColor = System.Drawing.SystemColors.Control;
			this.lblValueIsOpen.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblValueIsOpen.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblValueIsOpen.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblValueIsOpen.Location = new System.Drawing.Point( 88, 73 );
			this.lblValueIsOpen.Name = "lblValueIsOpen";
			this.lblValueIsOpen.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblValueIsOpen.Size = new System.Drawing.Size( 125, 16 );
			this.lblValueIsOpen.TabIndex = 31;
			this.lblValueIsOpen.Text = "N/A";
			// 
			// lblIsOpen
			// 
			this.lblIsOpen.BackColor = System.Drawing.SystemColors.Control;
			this.lblIsOpen.Cursor = System.Windows.Forms.Cursors.Default;
			this.lblIsOpen.Font = new System.Drawing.Font( "Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)( 0 )) );
			this.lblIsOpen.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblIsOpen.Location = new System.Drawing.Point( 5, 73 );
			this.lblIsOpen.Name = "lblIsOpen";
			this.lblIsOpen.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.lblIsOpen.Size = new System.Drawing.Size( 74, 16 );
			this.lblIsOpen.TabIndex = 30;
			this.lblIsOpen.Text = "Open:";
			this.lblIsOpen.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// frmMain
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size( 5, 13 );
			this.ClientSize = new System.Drawing.Size( 482, 351 );
			this.Controls.Add( this.btnRefresh );
			this.Controls.Add( this.lblDevice );
			this.Controls.Add( this.lblDiscContent );
			this.Controls.Add( this.lblValuePhysicalUsedSpace );
			this.Controls.Add( this.lblFreeSpace );
			this.Controls.Add( this.lblDiscStatus );
			this.Controls.Add( this.lblUsedSpace );
			this.Controls.Add( this.lblCapacity );
			this.Controls.Add( this.lblValueDiscStatus );
			this.Controls.Add( this.lblValuePhysicalFreeSpace );
			this.Controls.Add( this.lblValueCDDiscType );
			this.Controls.Add( this.lblValueLastSessionStatus );
			this.Controls.Add( this.lblValueSessions );
			this.Controls.Add( this.lblValuePhysicalCapacity );
			this.Controls.Add( this.lblCDDiscType );
			this.Controls.Add( this.lblSessionStatus );
			this.Controls.Add( this.lblSessions );
			this.Controls.Add( this.lblMediaType );
			this.Controls.Add( this.lblValueMediaType );
			this.Controls.Add( this.lblValueLogicalCapacity );
			this.Controls.Add( this.lblValueLogicalUsedSpace );
			this.Controls.Add( this.lblValueLogicalFreeSpace );
			this.Controls.Add( this.lblPhysical );
			this.Controls.Add( this.lblLogical );
			this.Controls.Add( this.lblValueIsOpen );
			this.Controls.Add( this.lblIsOpen );
			this.Controls.Add( this.tvwDiscContent );
			this.Controls.Add( this.cboDevices );
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = ((System.Drawing.Icon)( resources.GetObject( "$this.Icon" ) ));
			this.MaximizeBox = false;
			this.Menu = this.MainMenu1;
			this.MinimizeBox = false;
			this.Name = "frmMain";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Disc Information";
			this.Load += new System.EventHandler( this.frmMain_Load );
			this.ResumeLayout( false );
		}
		#endregion

		#endregion

		#region Application Specific Stuff

		/// <summary>
		/// The main entry point for the application.
		/// </summary>
		[STAThread]
		static void Main() 
		{
			// Blocks until the main form closes. The form's Load event is what starts engine
			// setup.
			Application.Run( new frmMain() );
		}

		/// <summary>
		/// Only writers are listed. Each entry keeps the engine's device index, because skipping
		/// non-writers means combo positions differ from engine indexes.
		/// </summary>
		void LoadDeviceCombo()
		{
			cboDevices.Items.Clear();

			// The device count is queried again on each pass. Indexes are short to match
			// GetDevice.
			for ( short deviceIndex = 0; deviceIndex < m_DVDEngine.GetDeviceCount(); deviceIndex++ )
			{
				IDevice pDevice = m_DVDEngine.GetDevice( deviceIndex );

				if ( pDevice.IsWriter() )
				{
					// The text shown in the list comes from GetDeviceString. The value is the
					// index the device reports for itself, not the loop counter.
					ValuePair pair = new ValuePair( pDevice.GetDeviceString(), pDevice.GetDeviceIndex() );

					cboDevices.Items.Add( pair );
				}
			}

			// Setting the selection raises SelectedIndexChanged, which picks the device and fills
			// in the disc details.
			if ( cboDevices.Items.Count > 0 )
				cboDevices.SelectedIndex = 0;
		}

		/// <summary>
		/// Turns a block count into a megabyte string using the current culture's number format.
		/// For example, 512 blocks are 1,048,576 bytes and give "1.00 MB", and 1000 blocks are
		/// 2,048,000 bytes, which is 1.953125 MB and gives "1.95 MB".
		/// </summary>
		string BlocksToSpaceString( long lBlocks )
		{
			//Convert Blocks (2048 bytes) to Actual Bytes
			ulong nBytes = (ulong)lBlocks;
			// Blocks are 2048 bytes each. The byte count is held as ulong so that large counts do
			// not overflow during the multiply.
			nBytes *= 2048;

			//Convert to Megabytes
			string szBuffer = string.Format( "{0:N2} MB", nBytes / (1024.0 * 1024) ); 
			
			// The result always ends in " MB", even for zero blocks, which gives "0.00 MB".
			return szBuffer;
		}

		/// <summary>
		/// Requires m_Device to be set, and every caller checks or sets it first. The order is:
		/// clear the tree, refresh the device, fill the labels, then build the tree. Reading disc
		/// info before the refresh could show figures from an earlier disc.
		/// </summary>
		void PopulateDiscInfo()
		{
			// The tree is cleared here, so PopulateTrackInfo can add the "Disc" root as node 0 and
			// expand it.
			tvwDiscContent.Nodes.Clear();

			// Get latest information ...
			m_Device.Refresh( true );

			// Fetched after Refresh so that every label below reflects the disc now in the drive.
			IDiscInfo pDiscInfo = m_Device.GetDiscInfo();

			// Disc status, CD type, media type and last session status each map one enum value to
			// one fixed label text.
			IDiscInfo.eDiscStatus discStatus = pDiscInfo.GetDiscStatus();

			// There is no default case, so a status outside these four leaves the label as it was.
			switch ( discStatus )
			{
				case IDiscInfo.eDiscStatus.edsEmpty:
					lblValueDiscStatus.Text = "Empty Disc.";
					break;

				case IDiscInfo.eDiscStatus.edsIncomplete:
					lblValueDiscStatus.Text = "Incomplete Disc.";
					break;

				case IDiscInfo.eDiscStatus.edsComplete:
					lblValueDiscStatus.Text = "Completed Disc.";
					break;

				case IDiscInfo.eDiscStatus.edsOthers:
					lblValueDiscStatus.Text = "Unknown Status.";
					break;
			}

			// The CD type is shown for every medium, including DVD and Blu-ray, where the engine's
			// value falls into whichever case it returns.
			IDiscInfo.eCDDiscType cdType = pDiscInfo.GetCDDiscType();

			// ecdOthers shows "Unknown", while any value not listed shows "N/A.".
			switch ( cdType )
			{
				case IDiscInfo.eCDDiscType.ecdCDROM_CDDA:
					lblValueCDDiscType.Text = "CDROM / CDDA Format.";
					break;

				case IDiscInfo.eCDDiscType.ecdCDI:
					lblValueCDDiscType.Text = "CDI Format.";
					break;

				case IDiscInfo.eCDDiscType.ecdCDROM_XA:
					lblValueCDDiscType.Text = "CDROM XA Format.";
					break;

				case IDiscInfo.eCDDiscType.ecdOthers:
					lblValueCDDiscType.Text = "Unknown";
					break;

				default:
					lblValueCDDiscType.Text = "N/A.";
					break;
			}

			IDiscInfo.eMediaType mediaType = pDiscInfo.GetMediaType();

			// emtUNKNOWN and any value not listed share the "Unknown" text.
			switch ( mediaType )
			{
				case IDiscInfo.eMediaType.emtNoMedia:
					lblValueMediaType.Text = "No Media";
					break;

				case IDiscInfo.eMediaType.emtCD_CDROM:
					lblValueMediaType.Text = "CDROM";
					break;

				case IDiscInfo.eMediaType.emtCD_R:
					lblValueMediaType.Text = "CD-R";
					break;

				case IDiscInfo.eMediaType.emtCD_RW:
					lblValueMediaType.Text = "CD-R/W";
					break;

				case IDiscInfo.eMediaType.emtDVD_ROM:
					lblValueMediaType.Text = "DVD-ROM";
					break;

				case IDiscInfo.eMediaType.emtDVD_RAM:
					lblValueMediaType.Text = "DVD-RAM";
					break;

				case IDiscInfo.eMediaType.emtDVD_R:
					lblValueMediaType.Text = "DVD-R";
					break;

				case IDiscInfo.eMediaType.emtDVD_RW:
					lblValueMediaType.Text = "DVD-R/W";
					break;

				case IDiscInfo.eMediaType.emtDVDPLUS_RW:
					lblValueMediaType.Text = "DVD+R/W";
					break;

				case IDiscInfo.eMediaType.emtDVDPLUS_R:
					lblValueMediaType.Text = "DVD+R";
					break;

				case IDiscInfo.eMediaType.emtDVD_DUAL_RLAYER:
					lblValueMediaType.Text = "DVD-R Dual Layer";
					break;

				case IDiscInfo.eMediaType.emtDVDPLUS_DUAL_RLAYER:
					lblValueMediaType.Text = "DVD+R Dual Layer";
					break;

				case IDiscInfo.eMediaType.emtBDROM:
					lblValueMediaType.Text = "BD-ROM (Blu-Ray)";
					break;

				case IDiscInfo.eMediaType.emtBDR:
					lblValueMediaType.Text = "BD-R (Blu-Ray)";
					break;

				case IDiscInfo.eMediaType.emtBDRE:
					lblValueMediaType.Text = "BD-RE (Blu-Ray)";
					break;

				case IDiscInfo.eMediaType.emtUNKNOWN:
				default:
					lblValueMediaType.Text = "Unknown";
					break;
			}

			// Unlike the disc status switch, this one has a default, so the label is always
			// overwritten.
			switch ( pDiscInfo.GetLastSessionStatus() )
			{
				case IDiscInfo.eSessionStatus.essEmpty:
					lblValueLastSessionStatus.Text = "Empty Session.";
					break;

				case IDiscInfo.eSessionStatus.essIncomplete:
					lblValueLastSessionStatus.Text = "Incomplete Session.";
					break;

				case IDiscInfo.eSessionStatus.essReserved:
					lblValueLastSessionStatus.Text = "Reserved Session.";
					break;

				case IDiscInfo.eSessionStatus.essComplete:
					lblValueLastSessionStatus.Text = "Complete Session.";
					break;

				case IDiscInfo.eSessionStatus.essUnknown:
				default:
					lblValueLastSessionStatus.Text = "Status Unknown.";
					break;
			}

			// The session count is shown as a plain number with no formatting.
			lblValueSessions.Text = pDiscInfo.GetSessionCount().ToString();

			// Open is shown as Yes or No from IsOpen.
			if ( pDiscInfo.IsOpen() )
				lblValueIsOpen.Text = "Yes";
			else
				lblValueIsOpen.Text = "No";

			//Retrieve Disc space.
			long nBlocks = m_Device.GetFreeSpaceBlocks( false );
			// In each pair below, false fills the physical label and true fills the logical one.
			lblValuePhysicalFreeSpace.Text = BlocksToSpaceString( nBlocks );

			// Each engine call returns a block count, and BlocksToSpaceString converts it to
			// megabytes.
			nBlocks = m_Device.GetFreeSpaceBlocks( true );
			lblValueLogicalFreeSpace.Text = BlocksToSpaceString( nBlocks );

			nBlocks = m_Device.GetUsedSpaceBlocks( false );
			lblValuePhysicalUsedSpace.Text = BlocksToSpaceString( nBlocks );

			nBlocks = m_Device.GetUsedSpaceBlocks( true );
			lblValueLogicalUsedSpace.Text = BlocksToSpaceString( nBlocks );

			nBlocks = m_Device.GetCapacityBlocks( false );
			lblValuePhysicalCapacity.Text = BlocksToSpaceString( nBlocks );

			nBlocks = m_Device.GetCapacityBlocks( true );
			lblValueLogicalCapacity.Text = BlocksToSpaceString( nBlocks );

			// Runs last because it depends on the tree having been cleared at the top of this
			// method.
			PopulateTrackInfo();
		}

		/// <summary>
		/// Builds a "Disc" root with one child per session and one line per track under the session
		/// it belongs to.
		/// </summary>
		void PopulateTrackInfo()
		{
			// nLastSession starts at 0 so that the first track read opens a session node. Tracks
			// are grouped under a new node only when the session number changes from the previous
			// track, so this relies on tracks arriving in session order.
			int nLastSession = 0, nCurrentSession = 1;

			// The same string is reused first for the session label and then for each track line.
			string szInfo;
			TreeNode pSessionNode = new TreeNode();
			TreeNode pRootNode = tvwDiscContent.Nodes.Add( "Disc" );
			IDiscInfo pDiscInfo = m_Device.GetDiscInfo();
			// One TrackInfo object is reused and filled by ReadTrackInfo for each track in turn.
			TrackInfo pTrackInfo = new TrackInfo();

			//Note: Tracks and not sessions, can be a problem when reporting ...
			for ( int nTrack = 1; nTrack < pDiscInfo.GetLastTrackNumber() + 1; nTrack++ )
			{
				// Tracks run from 1 up to and including the last track number. Listing stops at
				// the first track that cannot be read.
				if ( !m_Device.ReadTrackInfo( pTrackInfo, nTrack ) )
					break;

				// The session number is cast to int so it can be compared with nLastSession.
				nCurrentSession = ( int )pTrackInfo.GetSessionNumber();
				// On a change of session, a new node is created and later tracks attach to it.
				if ( nLastSession != nCurrentSession )
				{
					nLastSession = nCurrentSession;
					// Session numbers are padded to two digits, so session 2 reads "Session 02".
					szInfo = string.Format( "Session {0:00}", nLastSession );
					pSessionNode = pRootNode.Nodes.Add( szInfo );
				}

				// Each field is zero-padded. For example, track 3 at LBA 150 with 1200 blocks
				// reads "Track 03 - LBA: 00000150 Size: 00001200 Blocks (Data)".
				szInfo = string.Format( "Track {0:00} - LBA: {1:00000000} Size: {2:00000000} Blocks {3}",
					nTrack, pTrackInfo.GetStartLBA(), pTrackInfo.GetSizeBlocks(), ( pTrackInfo.IsAudio() ? "(Audio)" : "(Data)" ) );

				// The logical volume types are queried only for data tracks, so audio tracks never
				// list a file system.
				if ( pTrackInfo.IsData() )
				{
					// Get Logical Formats for tracks ...
					uint nLogicalFormat = m_Device.GetLogicalVolumeTypes( nTrack );

					// The logical format is a bit set in which 1 is ISO9660, 2 is Joliet and 4 is
					// UDF. More than one can be set, and each set bit appends its own name.
					if ( ( nLogicalFormat & 1u ) == 1u )
						szInfo += " ISO9660 ";
					// These tests are independent, not else-if. A value of 5, for example, appends
					// both " ISO9660 " and " UDF ".
					if ( ( nLogicalFormat & 2u ) == 2u )
						szInfo += " JOLIET ";
					if ( ( nLogicalFormat & 4u ) == 4u )
						szInfo += " UDF ";
				}

				// The blank flag is checked separately, so a blank track can also carry "(Data)"
				// or format names.
				if ( pTrackInfo.IsBlank() )
					szInfo += " Empty ";

				// We'll use the Current Session node (since we don't have actual Session Reading that works).
				pSessionNode.Nodes.Add( szInfo );
			}

			//Get CDDB information
			Toc toc = new Toc();
			if ( m_Device.ReadToc( toc ) )
			{
				szInfo = toc.GetCDDBID();

				for ( short nTrack = 1; nTrack < toc.GetTrackCount() + 1; nTrack++ )
				{
				}
			}

			SessionInfo pSIF = new SessionInfo();
			m_Device.ReadSessionInfo( pSIF );

			//Expand Tracks ...
			tvwDiscContent.Nodes[ 0 ].ExpandAll();
		}

		#endregion

		#region Event Handlers

		/// <summary>
		/// The argument is passed straight to the engine, as it is for Load below.
		/// </summary>
		void mnuDeviceEject_Click( object sender, System.EventArgs e ) 
		{
			// m_Device is still null here if the machine has no writer, because no combo entry was
			// ever selected.
			if ( m_Device == null ) return;
			m_Device.Eject( true );
		}

		void mnuDeviceCloseTray_Click( object sender, System.EventArgs e ) 
		{
			if ( m_Device == null ) return;
			// The labels are not refreshed after the tray closes. Refresh must be pressed to read
			// the new disc.
			m_Device.Load( true );
		}

		void mnuDeviceErase_Click( object sender, System.EventArgs e ) 
		{
			// Without a selected device there is nothing to erase, so the dialog is not opened.
			if ( m_Device == null ) return;
			// The dialog works on the currently selected device and is disposed once it closes.
			using ( frmErase dlg = new frmErase( m_DVDEngine, m_Device ) )
			{
				// Shown modally with this form as owner. The labels here are not updated after the
				// dialog closes.
				dlg.ShowDialog( this );
			}
		}

		void mnuFileExit_Click( object sender, System.EventArgs e ) 
		{
			// Closing this form, which was passed to Application.Run, ends the application.
			Close();
		}

		void btnRefresh_Click( object sender, System.EventArgs e ) 
		{
			// With no writer listed no device was ever selected.
			if ( m_Device == null ) return;
			PopulateDiscInfo();
		}

		/// <summary>
		/// The engine is created on load rather than in the constructor. If initialization fails,
		/// the form closes before any device is listed.
		/// </summary>
		void frmMain_Load( object sender, System.EventArgs e ) 
		{
			m_DVDEngine = new DVDEngine();

			// GetVersion is called before Initialize, so the title is set even when initialization
			// then fails.
			Text = string.Format( "DiscInfo (C#) NMSDVD Burning SDK for .NET - Version {0}", m_DVDEngine.GetVersion() );

			// Initialize is called with false. Every device call below depends on it returning
			// true.
			if ( !m_DVDEngine.Initialize( false ) )
			{
				MessageBox.Show( "Devices Cannot be initialized...Contact support!" );
				Close();
				// The return that follows keeps LoadDeviceCombo from running on an engine that
				// failed to initialize.
				Application.Exit();
				return;
			}
				
			// Filling the combo selects the first writer, which leads to the first disc display.
			LoadDeviceCombo();
		}

		void cboDevices_SelectedIndexChanged( object sender, System.EventArgs e ) 
		{
			// The stored value is the engine's device index, cast to short to match GetDevice.
			ValuePair pair = ( ValuePair )cboDevices.Items[ cboDevices.SelectedIndex ];
			// The cast to short matches GetDevice. The device found here replaces the one used by
			// every menu command.
			m_Device = m_DVDEngine.GetDevice( ( short )pair.Value );

			// Every change of selection rebuilds all labels and the tree for the newly chosen
			// device.
			PopulateDiscInfo();
		}

		#endregion
	}
}

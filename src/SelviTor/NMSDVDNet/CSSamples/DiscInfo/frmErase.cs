using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace SelviTor.NMSDVDNet.CSSamples.DiscInfo
{
    public partial class frmErase : Form
    {
        #region Class member defines...

        bool _closeOK;
        private IDevice _device;
        DVDEngine _dvdEngine;

        OnEraseStatusEventHandler _onEraseStatusEvent;
        OnEraseErrorEventHandler _onEraseErrorEvent;
        #endregion

        public frmErase(DVDEngine dvdEngine, IDevice device)
        {
            this._closeOK = true;
            this._device = device;
            this._dvdEngine = dvdEngine;

            // The delegates are kept in fields so that Dispose removes the same instances it
            // added. Without that, the device would keep a reference to a disposed form and call
            // it.
            this._onEraseStatusEvent = OnEraseStatusHandler;
            this._onEraseErrorEvent = OnEraseErrorHandler;
            device.OnEraseStatusEvent += this._onEraseStatusEvent;
            device.OnEraseErrorEvent += this._onEraseErrorEvent;

            InitializeComponent();
        }

        #region WindowForm Overrides

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Unsubscribing here stops device callbacks from reaching controls that are being
                // torn down.
                this._device.OnEraseStatusEvent -= this._onEraseStatusEvent;
                this._device.OnEraseErrorEvent -= this._onEraseErrorEvent;

                if (components != null)
                {
                    this.components.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        #endregion
        #region Event Handlers

        /// <summary>
        /// This routine is called by DVDEngine to report the status of processing for
        /// "Erase Disc" requests. This function is called multiple times during disc 
        /// erase and can be used to report progress status to a user.
        /// 
        /// This function can be called by many threads so it needs to be written 
        /// in a thread-safe manner.
        /// </summary>
        #region OnEraseStatusHandler()...
        void OnEraseStatusHandler(object sender, OnEraseStatusEventArgs e)
        {
            if (this.InvokeRequired)
            {   // Windows Forms are not Thread Safe, we need to invoke this :(
                // We're not in the UI thread, so we need to call Invoke
                this.Invoke(new OnEraseStatusEventHandler(this.OnEraseStatusHandler), new object[] { sender, e });
                // The marshalled call runs the handler again on the UI thread, so this return
                // stops it from also touching controls on the calling thread.
                return;
            }
            switch (e.status)
            {
                
                // Normal writing status messages...
                case OnEraseStatusEventArgs.eEraseStatusCode.Begin:
                    this._closeOK = false;
                    lblStatus.Text = "Erasing Disc...Please Wait!!";
                    btnCancel.Enabled = false;
                    btnErase.Enabled = false;
                    // The Begin event also carries a progress value, which resets the bar for a
                    // new run. The value must lie within the bar's Minimum and Maximum or the
                    // assignment throws.
                    prgErase.Value = e.progress;
                    break;
                
                // All done with the erase...
                case OnEraseStatusEventArgs.eEraseStatusCode.End:
                    lblStatus.Text = "Erase operation complete!!!";
                    // MessageBox blocks the UI thread here. Buttons and the close flag are
                    // restored only after the user dismisses the box.
                    MessageBox.Show("Erase Completed!!!");
                    btnCancel.Enabled = true;
                    btnErase.Enabled = true;
                    this._closeOK = true;
                    break;
            case OnEraseStatusEventArgs.eEraseStatusCode.Error:
                    lblStatus.Text = "Error Erasing Disc!!!";
                    btnCancel.Enabled = true;
                    btnErase.Enabled = true;
                    this._closeOK = true;
                    break;

                case OnEraseStatusEventArgs.eEraseStatusCode.Update:
                    prgErase.Value = e.progress;
                    break;
            }
        }
        #endregion
         /// <summary>
        /// This function accepts and reports IDevice object Erase Disc errors. 
        /// 
        /// This function can be called by many threads so it needs to be written 
        /// in a thread-safe manner.
        /// </summary>
        #region OnEraseErrorHandler...
        void OnEraseErrorHandler(object sender, OnEraseErrorEventArgs e)
        {
            if (this.InvokeRequired)
            {   // Windows Forms are not Thread Safe, we need to invoke this :(
                // We're not in the UI thread, so we need to call Invoke
                this.Invoke(new OnEraseErrorEventHandler(this.OnEraseErrorHandler), new object[] { sender, e });
                return;
            }
            // The device error code and the sense message come from the error object the device
            // supplies with the event.
            string buf = String.Format("Device Error: (({0})) - ({1})", e.error.GetDeviceErrorCode().ToString(), e.error.GetSenseErrorMsg());
            MessageBox.Show(buf);
            btnCancel.Enabled = true;
            btnErase.Enabled = true;
            // A device error alone re-enables the dialog, whether or not an Error status also
            // arrives.
            this._closeOK = true;
        }
        #endregion
        #region Button Handlers...
        private void btnErase_Click(object sender, EventArgs e)
        {
            bool bOK = false;
            bool bQuick = false;

            // The dialog stays closable through every early return below until an erase actually
            // starts.
            this._closeOK = true;

            //Get the media type for the current drive...
            this._device.Refresh(false);
            IDiscInfo mi = this._device.GetDiscInfo();
            IDiscInfo.eMediaType mtype = mi.GetMediaType();
            if (mtype == IDiscInfo.eMediaType.None)
            {
                MessageBox.Show("No Media Loaded.");
                return;
            }
            else
            {
                if( !mi.IsErasable() )
                {
                    MessageBox.Show("The current media is not re-writable.");
                    return;
                }

                // Each check pairs one drive feature with one media type. Any single match is
                // enough to allow the erase, and bOK starts false so media with no matching pair
                // is rejected.
                if( this._device.IsFeatureSupported(IDevice.eFeatures.CDRW_CAV_WritePortable ) &&  mtype == IDiscInfo.eMediaType.CDRW )
                    bOK = true;

                if( this._device.IsFeatureSupported(IDevice.eFeatures.CDRW_ZCAV_WritePortable) &&  mtype == IDiscInfo.eMediaType.CDRW )
                    bOK = true;

                if( this._device.IsFeatureSupported(IDevice.eFeatures.DVDMinusRW_WritePortable) &&  mtype == IDiscInfo.eMediaType.DVDMinusRW )
                    bOK = true;

                if( this._device.IsFeatureSupported(IDevice.eFeatures.DVDPlusRW_WritePortable) &&  mtype == IDiscInfo.eMediaType.DVDPlusRW )
                    bOK = true;

                if( this._device.IsFeatureSupported(IDevice.eFeatures.DVDPlusRWDL_WritePortable) &&  mtype == IDiscInfo.eMediaType.DVDPlusRWDL )
                    bOK = true;
            }

            if (!bOK)
            {
                MessageBox.Show("Selected drive does not support re-writable discs of this format.");
                return;
            }

            bQuick = this.chkQuikErase.Checked;
            // The erase runs at the drive's maximum write speed. A false result means nothing
            // started, so no status events will follow to reset the UI.
            if (!this._device.EraseDisc(bQuick, this._device.GetMaxWriteSpeed()))
            {
                MessageBox.Show("Could not start Erase operation!!!");
                this._closeOK = true;
                return;
            }

            // Setting this only after EraseDisc has returned true keeps the dialog closable when
            // no erase was started. The Begin status event also clears it, so closing stays
            // blocked even if Begin arrives first.
            this._closeOK = false;
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }
        #endregion

        private void frmErase_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Closing is vetoed while an erase is running, so the form and its device
            // subscriptions outlive the operation. Every path that ends an erase (End, Error,
            // device error) sets the flag back to true.
            e.Cancel = !this._closeOK;
        }
        #endregion
    }
}

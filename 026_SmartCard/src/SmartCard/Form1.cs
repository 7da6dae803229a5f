/*
 * Test form that drives a smart card reader through SmartCardApi. The constructor checks the
 * hardware options, fills the slot, voltage and mode lists, and initializes the protocol; each
 * button handler then sends one command to the slot chosen in cmbSlot. Every command writes the
 * card status and error code into the shared Status and Error fields by reference, and
 * SetStateError shows them after the call, while ClearStateError empties the output boxes before
 * it. Handlers return at once when smartCard is null, which is the state left by a missing smart
 * card option or a failed ProtocolInit. Closing releases the system service and deinitializes the
 * protocol, and Program.Main starts the form only when no window with the same class and title
 * exists.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using NSysSvcApi;
using NSmartCardApi;
using _Native;

//////////////////////////////////////////////////////////////////////////////////////////////////

namespace SmartCard
{    /// <summary>
    ///  Form for SmartCardApi Test Application
    /// </summary>

    public partial class Form1 : System.Windows.Forms.Form
    {
        //////////////////////////////////////////////////////////////////////
        // Varibales for form
        //////////////////////////////////////////////////////////////////////

        public const string title = "SmartCard Example";    // title of this form

        //////////////////////////////////////////////////////////////////////
        // Varibales for SmartCardApi
        //////////////////////////////////////////////////////////////////////

        private SmartCardApi smartCard = null;

        /// <summary>
        /// Kept open after the constructor's hardware check when a smart card option is present; it
        /// is disposed and set to null on closing.
        /// </summary>
        public SysSvcApi sysService = null;

        /// <summary>
        /// Result of the most recent command; each handler overwrites it, so it never describes an
        /// earlier call.
        /// </summary>
        private SCARD_RESULT result = SCARD_RESULT.SCARD_E_OTHERS;
        /// <summary>
        /// Passed by reference to every SmartCardApi call and overwritten each time; SetStateError
        /// shows only its low four bits.
        /// </summary>
        private STATUS_CODE Status = STATUS_CODE.FAILED;                   // Status Flag(1byte)
        private ERROR_CODE Error = ERROR_CODE.CMD;                      // Error Code(1byte)  

        //////////////////////////////////////////////////////////////////////
        /// <summary>
        /// Initialize Form1 object
        /// </summary>
        public Form1()
        {
            // Must run first because the lines below change panel1 and the combo boxes that it
            // creates.
            InitializeComponent();              // Designer generated, don't delete

            // Program.Main searches for a window with this same literal text, so title and that
            // search string must stay equal or a second instance will start.
            this.Text = title;
            this.MinimizeBox = false;
            this.MaximizeBox = false;

            // Pocket PC
            if( Utils.IsWinCE )
            {
                // When Utils.IsWinCE is true the menu is removed and the panel is placed at the
                // top-left corner.
                this.Menu = null;
                this.panel1.Location = new System.Drawing.Point(0, 0);
            }

            // Verify SmartCard Option
            sysService = new SysSvcApi();
            // GetHardwareOptions fills the structure, and only its SmartCard member is checked
            // here.
            HW_OPTIONS option = new HW_OPTIONS();
            sysService.GetHardwareOptions( ref option );

            // Without a smart card option the service is released and the constructor returns
            // before the lists are filled or SmartCardApi is created, so smartCard stays null and
            // every button does nothing.
            if( option.SmartCard == HW_TYPE_SMARTCARD.NO_TYPE )
            {
                sysService.Dispose();
                sysService = null;

                MessageBox.Show( "SmartCard is not found!" );
                return;
            }
            // The item position is used as the slot number: each handler converts
            // cmbSlot.SelectedIndex to a byte, so the third item sends slot 2.
            cmbSlot.Items.Add( "Slot 0" );
            cmbSlot.Items.Add( "Slot 1" );
            cmbSlot.Items.Add( "Slot 2" );
            cmbSlot.Items.Add( "Slot 3" );
            cmbSlot.Items.Add( "Slot 4" );
            cmbSlot.SelectedIndex = 0;

            // Set Combobox for Voltage
            cmbVolt.Items.Add( "AUTO" );					// VOLT_AUTO
            cmbVolt.Items.Add( "VOLT_1_8" );				// VOLT_1_8
            cmbVolt.Items.Add( "VOLT_3_0" );				// VOLT_3_0
            cmbVolt.Items.Add( "VOLT_5_0" );				// VOLT_5_0
            // Index 2 selects VOLT_3_0 at start; btnPowerOn_Click maps list positions to VOLTAGE
            // values, so the order here must match its switch.
            cmbVolt.SelectedIndex = 2;

            // Set Combobox for Mode
            cmbMode.Items.Add( "EMV_MODE" );				// EMV_MODE
            cmbMode.Items.Add( "ISO_MODE" );				// ISO_MODE
            // Index 1 selects ISO_MODE at start; the order must match the mode switch in
            // btnPowerOn_Click.
            cmbMode.SelectedIndex = 1;

            // Initialize SmartCardApi
            smartCard = new SmartCardApi();
            // ProtocolInit must succeed before any command is sent; on failure smartCard is set to
            // null so the handlers skip their calls, while sysService stays open until closing.
            result = smartCard.ProtocolInit();
            if (result != SCARD_RESULT.SCARD_S_SUCCESS)
            {
                smartCard = null;
                MessageBox.Show( "ProtocolInit : " + result.ToString() );
                return;
            }			
        }

        /// <summary>
        /// The null checks cover both early returns in the constructor, so ProtocolDeinit is called
        /// only on an instance whose ProtocolInit succeeded.
        /// </summary>
        private void Form1_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if ( sysService != null )
            {
                sysService.Dispose();
                sysService = null;
            }
            if ( smartCard != null)
            {
                smartCard.ProtocolDeinit();
                smartCard = null;
            }
        }

        /// <summary>
        /// Shows both codes as enum names; the status is masked to its low four bits first, so a
        /// returned 0x41 is shown as the name (or number) for 0x01.
        /// </summary>
        private void SetStateError( STATUS_CODE State, ERROR_CODE Error )
        {
            State &= (STATUS_CODE)0x0F;
            tbxStatus.Text = State.ToString();
            tbxError.Text = Error.ToString();
            return;
        }
        /// <summary>
        /// Empties the data box and both code boxes so that a failed call does not leave the
        /// previous command's output on screen.
        /// </summary>
        private void ClearStateError()
        {
            txtData.Text = string.Empty;
            tbxStatus.Text = string.Empty;
            tbxError.Text = string.Empty;
            return;
        }

        #region Smart Card API

        # region  SlotStatus
        // SlotStatus
        private void btnSlotStatus_Click(object sender, System.EventArgs e)
        {
            if ( smartCard == null ) return;
            ClearStateError();

            // On a failed call a message box shows the result and the status boxes stay empty,
            // whereas PowerOn and the parameter calls show status and error on failure.
            result = smartCard.GetSlotStatus( Convert.ToByte( cmbSlot.SelectedIndex),
                                                  ref Status, ref Error );
            if( result != SCARD_RESULT.SCARD_S_SUCCESS )
            {
                MessageBox.Show( "GetSlotStatus : " + result.ToString() );
                return;
            }

            SetStateError( Status, Error );

            return;
        }

        // PowerOn
        private void btnPowerOn_Click(object sender, System.EventArgs e)
        {
            if ( smartCard == null ) return;
            // These starting values stay in effect only when a list index matches no case in the
            // switches below.
            VOLTAGE Volt = VOLTAGE.VOLT_AUTO;
            OP_MODE Mode = OP_MODE.EMV_MODE;

            // Receive buffer for the answer to reset; PowerOn writes the number of valid bytes to
            // pATR_Len, and only that many are printed.
            Byte[] pRxATR = new Byte[1024];
            uint pATR_Len = 0;
            uint nIndex=0;
            string strATR = string.Empty;
            
            // Clear
            ClearStateError();

            // Voltage
            switch( cmbVolt.SelectedIndex )
            {
                case 0:
                    Volt = VOLTAGE.VOLT_AUTO;
                    break;
                case 1:
                    Volt = VOLTAGE.VOLT_1_8;
                    break;
                case 2:
                    Volt = VOLTAGE.VOLT_3_0;
                    break;
                case 3:
                    Volt = VOLTAGE.VOLT_5_0;
                    break;
            }

            // Operation Mode
            switch( cmbMode.SelectedIndex )
            {
                case 0:
                    Mode = OP_MODE.EMV_MODE;
                    break;
                case 1:
                    Mode = OP_MODE.ISO_MODE;
                    break;
            }

            // Slot, mode and voltage go in; status, error, the ATR bytes and their count come
            // back.
            result = smartCard.PowerOn( Convert.ToByte( cmbSlot.SelectedIndex),
                                        Mode, Volt, ref Status, ref Error, 
                                        pRxATR, ref pATR_Len);
            // On failure only the status and error codes are shown, with no ATR text.
            if( result != SCARD_RESULT.SCARD_S_SUCCESS )
            {
                SetStateError( Status, Error );
                return;
            }

            strATR = "ATR : ";			
            // Each byte becomes two uppercase hex digits and a space, so the bytes 0x3B and 0x00
            // give "ATR : 3B 00 ".
            for( nIndex = 0; nIndex < pATR_Len; nIndex++ )
            {
                strATR += pRxATR[nIndex].ToString("X2") + " ";
            }
            txtData.Text = "";
            txtData.Text = strATR;

            SetStateError( Status, Error );

            return;
        }

        // PowerOff
        private void btnPowerOff_Click(object sender, System.EventArgs e)
        {
            if ( smartCard == null ) return;
            ClearStateError();

            // The returned value is stored in result but the display does not depend on it; the
            // status and error written by the call are shown in every case.
            result = smartCard.PowerOff( Convert.ToByte( cmbSlot.SelectedIndex), 
                                         ref Status, ref Error );

            SetStateError( Status, Error );

            return;
        }
        # endregion

        # region Prameters
        // SetParameters
        private void btnSetParam_Click(object sender, System.EventArgs e)
        {
            if ( smartCard == null ) return;
            ClearStateError();

            // The protocol and the byte 0x18 are fixed here rather than taken from the form;
            // btnGetParam_Click reads back a protocol and a byte that it labels FiDi.
            result = smartCard.SetParameters( Convert.ToByte( cmbSlot.SelectedIndex),
                                              TPROTOCOL.CARD_PROTOCOL_T0,
                                              0x18, ref Status, ref Error );

            SetStateError( Status, Error );

            return;
        }

        private void btnGetParam_Click(object sender, System.EventArgs e)
        {
            if ( smartCard == null ) return;
            // These starting values are overwritten by GetParameters through its ref parameters.
            TPROTOCOL Protocol = TPROTOCOL.CARD_PROTOCOL_T0;
            Byte Fi_Di = 0x00;
            ClearStateError();

            result = smartCard.GetParameters( Convert.ToByte( cmbSlot.SelectedIndex),
                                              ref Protocol, ref Fi_Di, ref Status, ref Error );
            if( result != SCARD_RESULT.SCARD_S_SUCCESS )
            {
                SetStateError( Status, Error );
                return;
            }

            // The byte is printed as two hex digits, so a value of 0x18 shows as "FiDi=18".
            string strParam = string.Format( "Protocol={0}, FiDi={1}", Protocol.ToString(), Fi_Di.ToString("X2") );
        
            txtData.Text = strParam;
            SetStateError( Status, Error );
            
            return;
        }

        // SetDefaultParameter
        private void btnDefault_Click(object sender, System.EventArgs e)
        {
            if ( smartCard == null ) return;
            ClearStateError();

            // The return value is not stored, so the display relies on status and error alone.
            smartCard.SetDefaultParameter( Convert.ToByte( cmbSlot.SelectedIndex),
                                           ref Status, ref Error );

            SetStateError( Status, Error );

            return;
        }
        # endregion

        // TransferBlock
        private void btnTxBlock_Click(object sender, System.EventArgs e)
        {
            if ( smartCard == null ) return;
            // This fixed 20-byte command is sent unchanged on every click, and its length is
            // passed as the send count.
            Byte[] pTxData = { 0x00, 0xA4, 0X04, 0X00, 0X0E, 0X31, 0X50, 0X41, 0X59, 0X2E, 
                               0X53, 0X59, 0X53, 0X2E, 0X44, 0X44, 0X46, 0X30, 0X31, 0X00 };
            // TransferBlock writes the number of received bytes to RxLen, and only that many bytes
            // of this 1024-byte buffer are printed.
            Byte[] pRxData = new Byte[1024];
            uint RxLen = 0;
            uint nIndex=0;
            string strData = string.Empty;
            ClearStateError();

            result = smartCard.TransferBlock( Convert.ToByte( cmbSlot.SelectedIndex),
                                              (uint)pTxData.Length, pTxData,
                                              ref RxLen, pRxData,
                                              ref Status, ref Error );
            if( result != SCARD_RESULT.SCARD_S_SUCCESS )
            {
                SetStateError( Status, Error );
            }
            else
            {
                strData = "RxData : ";			
                // Uses the same hex formatting as the ATR: two digits and a space for each
                // received byte.
                for( nIndex = 0; nIndex < RxLen; nIndex++ )
                {
                    strData += pRxData[nIndex].ToString("X2") + " ";
                }
                txtData.Text = "";
                txtData.Text = strData;
                SetStateError( Status, Error );
            }

            return;
        }

        // GetFWVersion
        private void btnFwVersion_Click(object sender, System.EventArgs e)
        {
            if ( smartCard == null ) return;
            // Two bytes come back: index 0 is shown as Library and index 1 as Firmware.
            Byte[] pFwVersion = new Byte[2];
            string strVersion = "";
            ClearStateError();

            result = smartCard.GetFWVersion( Convert.ToByte( cmbSlot.SelectedIndex),
                                              pFwVersion,
                                              ref Status, ref Error );
            if( result != SCARD_RESULT.SCARD_S_SUCCESS )
            {
                MessageBox.Show( "GetFWVersion : " + result.ToString() );
                return;
            }
			
            // Each byte is split into nibbles, the high one before the dot and the low one after
            // it, so 0x12 shows as 1.2 and 0x0A shows as 0.10.
            strVersion = "Library(" + Convert.ToString(pFwVersion[0] >> 4) + "." + Convert.ToString(pFwVersion[0] & 0x0f) + ") Firmware(" + Convert.ToString(pFwVersion[1] >> 4) + "." + Convert.ToString(pFwVersion[1] & 0x0f) + ")";
            txtData.Text = "";
            txtData.Text = strVersion;
            SetStateError( Status, Error );
        }
        #endregion
    }

    /// <summary>
    /// Entry point that opens the form only if no window with the same class and title is already
    /// open.
    /// </summary>
    static class Program
    {
        // MTAThread
        [MTAThread]
        static void Main()
        {
            // Run Only One
            IntPtr FormHandle = Utils.FindWindow( "#NETCF_AGL_BASE_", "SmartCard Example");
            // An existing window is brought to the front and this process exits without creating
            // Form1, so the hardware check and protocol setup run in one instance at a time.
            if (FormHandle != IntPtr.Zero)
            {
                Utils.SetForegroundWindow(FormHandle);
                return;
            }
            Application.Run(new Form1());
        }
    }
}

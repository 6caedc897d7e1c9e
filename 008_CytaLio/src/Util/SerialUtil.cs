/*
 * A form for trying out a serial device by hand. The user picks port settings, opens a port by
 * number or lets Auto-Find probe every port with "TEST", then sends lines from the outgoing box
 * with a chosen terminator. A 500 ms timer, raised on the UI thread, drains received bytes into
 * the incoming box as raw byte/char pairs or as text, and can drop chunks that match an ignore
 * list. While logging is on, the same received bytes are also collected and written to bytelog.txt
 * when logging stops. IsPortOpen and HypotPort are the state shared by all handlers.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.IO.Ports;
using System.Threading;
using System.Windows.Forms;
using Timer = System.Timers.Timer;

namespace CytaLio.Util
{
    public class SerialUtil : Form
    {
        private IContainer components;
        internal TextBox txtComm;
        internal TextBox txtOut;
        internal TextBox txtIn;
        internal RadioButton radCRLF;
        internal RadioButton radCR;
        internal RadioButton radLF;
        internal RadioButton radNone;
        internal Label Label1;
        internal ComboBox cboBaud;
        internal Label Label2;
        internal Label Label3;
        internal ComboBox cboHandshake;
        internal Label Label4;
        internal ComboBox cboDataBits;
        internal Label Label5;
        internal ComboBox cboStopBits;
        internal ComboBox cboParity;
        internal Label Label6;
        internal Label Label7;
        internal Label Label8;
        internal RadioButton radOther;
        internal TextBox txtOther;
        internal Label Label9;
        internal Label Label10;
        internal TextBox txtIgnore;
        internal CheckBox chkIgnore;
        private Button logButton;
        private Button autoFindButton;
        private Button openButton;
        private Button sendButton;
        internal CheckBox rawBytes;

        public SerialUtil()
        {
            // The Load handler only runs when the form is shown, so InitializeComponent has
            // already created the combo boxes it sets.
            Load += SerialUtil_Load;

            InitializeComponent();
        }

        /// <summary>
        /// Specifies the state of the Hypot Port
        /// </summary>
        bool IsPortOpen { get; set; }

        /// <summary>
        /// Serial port created to monitor for Hypot devices
        /// </summary>
        SerialPort HypotPort { get; set; }

        Timer ReadTimer { get; set; }

        /// <summary>
        /// A copy of txtIgnore taken when a port is opened, so changes to the ignore box only take
        /// effect after reopening.
        /// </summary>
        string[] Ignored { get; set; }

        internal Button CmdLogButton
        {
            get
            {
                return logButton;
            }

            // The old button is unhooked before the new one is hooked, so swapping buttons never
            // leaves two Click handlers running.
            set
            {
                if (logButton != null)
                {
                    logButton.Click -= CmdLogButtonClick;
                }

                logButton = value;
                if (logButton != null)
                {
                    logButton.Click += CmdLogButtonClick;
                }
            }
        }

        /// <summary>
        /// Set and cleared only by CmdLogButtonClick; ByteList is created fresh each time logging
        /// starts.
        /// </summary>
        private bool ShouldLogBytes { get; set; }
        private List<Byte> ByteList { get; set; }

        private void CmdOpenButtonClick(object sender, EventArgs e)
        {
            // Acts as a toggle: with the port open it closes it, otherwise it builds a new port
            // from the form fields.
            if (IsPortOpen)
            {
                try
                {
                    HypotPort.Close();
                    IsPortOpen = false;
                    openButton.Text = "Open Port";
                }
                catch (Exception ex)
                {
                    MessageBox.Show("Error Closing Port: " + ex.Message + ex.StackTrace);
                }

            }
            else
            {
                // The combo indexes map onto the enums in list order; stop bits add one because
                // StopBits.None is 0, so "Two" at index 1 gives StopBits.Two (2). A non-numeric
                // txtComm only fails when Open runs.
                HypotPort = new SerialPort
                {
                    PortName = "COM" + txtComm.Text,
                    BaudRate = int.Parse(cboBaud.SelectedItem.ToString()),
                    Handshake = (Handshake)cboHandshake.SelectedIndex,
                    DataBits = int.Parse(cboDataBits.SelectedItem.ToString()),
                    StopBits = (StopBits)(cboStopBits.SelectedIndex + 1),
                    Parity = (Parity)cboParity.SelectedIndex
                };
                //Specify RTS according to Handshake setting
                //Set RTS now, or open will fail if cable does not allow RTS
                //If Handshake, RTS or both.
                if (HypotPort.Handshake == Handshake.RequestToSend || HypotPort.Handshake == Handshake.RequestToSendXOnXOff)
                {
                    // Only the two RTS handshake modes turn RTS on; None and Xon/Xoff leave it
                    // off.
                    HypotPort.RtsEnable = true;
                }

                Ignored = txtIgnore.Text.Split(',');

                try
                {
                    HypotPort.Open();
                    IsPortOpen = true;
                    openButton.Text = "Close Port";
                }
                catch (Exception exception)
                {
                    // On failure IsPortOpen stays false, so the timer and Send keep treating the
                    // port as closed.
                    MessageBox.Show("Error opening " + HypotPort.PortName + ", HyPot Communications will be In-Operable."
                        + Environment.NewLine + "Error reported was: " + exception.Message);
                }

            }


        }


        /// <summary>
        /// A handler that is called when the form loads.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SerialUtil_Load(object sender, EventArgs e)
        {

            //Sets Hypot Serial port settings to meet specs for Hypot C III. 
            //These should be configurable for other instruments as necessary.
            cboBaud.SelectedIndex = 3;
            // Index 3 of the baud list is "9600", and with the lines below the defaults are no
            // handshake, 8 data bits, one stop bit, no parity and COM1.
            cboHandshake.SelectedIndex = 0;
            cboDataBits.SelectedIndex = 1;
            cboStopBits.SelectedIndex = 0;
            cboParity.SelectedIndex = 0;
            txtComm.Text = "1";
            // SynchronizingObject raises Elapsed on the form's thread, so HandleMessages can write
            // to the text boxes directly.
            ReadTimer = new Timer
            {
                Interval = 500,
                SynchronizingObject = this
            };
            ReadTimer.Elapsed += HandleMessages;
            ReadTimer.Start();
        }
        private void HandleMessages(Object sender, System.Timers.ElapsedEventArgs e)
        {
            // This returns before Stop, so the timer keeps ticking every 500 ms while no port is
            // open.
            if (!IsPortOpen) { return; }
            // The timer stays stopped while a chunk is read and shown, so ticks cannot pile up
            // behind a slow update; it restarts at the end.
            ReadTimer.Stop();
            if (HypotPort.BytesToRead > 0)
            {
                
                // BytesToRead is read once and only that count is taken, so bytes arriving
                // meanwhile wait for the next tick.
                int iBytesToRead = HypotPort.BytesToRead;
                Byte[] bArray = new Byte[iBytesToRead];
                HypotPort.Read(bArray, 0, iBytesToRead);
                if (ShouldLogBytes) { foreach (var t in bArray) { ByteList.Add(t); } }
                if (rawBytes.Checked)
                {
                    for (int i = 0; i <= bArray.Length - 1; i++)
                    {
                        // Each byte goes on its own line as its decimal value and its character,
                        // so byte 65 shows as "65 - A".
                        txtIn.Text += bArray[i] + " - " + (char)bArray[i] + Environment.NewLine;
                    }
                }
                else
                {
                    // Code page 28591 turns each byte into one character, so the replacements
                    // below work on single byte values.
                    string sReply = System.Text.Encoding.GetEncoding(28591).GetString(bArray);
                    sReply = sReply.Replace("\r", Environment.NewLine);
                    // Received characters U+00C0 and U+00D0 are shown as the words ACK and NAK.
                    sReply = sReply.Replace('\u00C0'.ToString(), "ACK");
                    sReply = sReply.Replace('\u00D0'.ToString(), "NAK");
                    bool bFound = false;
                    if (chkIgnore.Checked)
                    {
                        // One match drops the whole chunk. An empty ignore box splits into one
                        // empty string, which every reply contains, so with the box checked
                        // nothing is shown.
                        for (int j = 0; j <= Ignored.Length - 1; j++)
                        {
                            if (sReply.Contains(Ignored[j]))
                            {
                                bFound = true;
                                break;
                            }
                        }
                    }

                    if (!bFound)
                    {
                        txtIn.Text += sReply;
                    }
                }
            }
            ReadTimer.Start();
        }
        private string GetDelimiter()
        {
            string theDelim = "";
            // radNone, or no checked button, leaves the empty delimiter, so lines are sent with
            // nothing after them.
            if (radCR.Checked) theDelim = "\r";
            else if (radLF.Checked) theDelim = "\n";
            else if (radCRLF.Checked) theDelim = "\r\n";
            else if (radOther.Checked)
            {
                string[] sElements = txtOther.Text.Split(',');
                // Entries are decimal character codes: "13,10" gives CR then LF. An empty or
                // non-numeric entry makes int.Parse throw FormatException.
                for (int i = 0; i <= sElements.Length - 1; i++) { theDelim += ((char)int.Parse(sElements[i])).ToString(); }
            }
            return theDelim;
        }
        private void CmdSendButtonClick(object sender, EventArgs e)
        {
            if (IsPortOpen) //if port is open.
            { //Send outgoing messages.
                // Each non-empty line of the box is sent as a separate message, and GetDelimiter
                // is called again for each one.
                var messages = txtOut.Text.Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries);
                for (var i = 0; i <= (messages.Length - 1); i++)
                {
                    HypotPort.Write(messages[i] + GetDelimiter());
                    // The 200 ms pause between lines runs on the UI thread, so the form does not
                    // respond while a long batch is sent.
                    Thread.Sleep(200);
                }
                //Clean out the outgoing text box.
                txtOut.Text = "";
            }
            else
            {
                //Otherwise show message.
                MessageBox.Show("Open the Port");
            }
        }

        private void CmdLogButtonClick(object sender, EventArgs e)
        {
            // The first click starts a new, empty log and the next click writes it and stops
            // logging.
            if (!ShouldLogBytes)
            {
                ShouldLogBytes = true;
                ByteList = new List<byte>();
            }
            else
            {
                ShouldLogBytes = false;
                // Written to bytelog.txt in the current directory as raw bytes, replacing any
                // earlier file.
                File.WriteAllBytes("bytelog.txt", ByteList.ToArray());
            }


        }

        private void CmdAutoFindButtonClick(object sender, EventArgs e)
        {
            
            // Ports are tried in the order GetPortNames returns them, and the first that answers
            // is kept open.
            var allPorts = new List<string>(SerialPort.GetPortNames());
            foreach (var COMname in allPorts)
            {
                try
                {
                    // This is checked for each port, so with a port already open the message
                    // appears once per port.
                    if (IsPortOpen)
                    {
                        MessageBox.Show("Cannot do this while a port is open");
                    }
                    else
                    {
                        // Unlike the Open button, RTS is not enabled here, whatever the handshake
                        // setting.
                        HypotPort = new SerialPort
                        {
                            PortName = COMname,
                            BaudRate = int.Parse(cboBaud.SelectedItem.ToString()),
                            Handshake = (Handshake)cboHandshake.SelectedIndex,
                            DataBits = int.Parse(cboDataBits.SelectedItem.ToString()),
                            StopBits = (StopBits)(cboStopBits.SelectedIndex + 1),
                            Parity = (Parity)cboParity.SelectedIndex
                        };
                        HypotPort.Open();
                        HypotPort.Write("TEST" + GetDelimiter());
                        // 250 ms is the whole wait for a reply; a device that answers later counts
                        // as silent and the port is closed.
                        Thread.Sleep(250);
                        if (HypotPort.BytesToRead > 0)
                        {
                            int iBytesToRead = HypotPort.BytesToRead;
                            Byte[] bArray = new Byte[iBytesToRead];
                            HypotPort.Read(bArray, 0, iBytesToRead);
                            if (bArray.Length != 0)
                            {
                                Ignored = txtIgnore.Text.Split(',');
                                // The port is left open and the form is set up as if Open Port had
                                // been clicked, so the timer starts reading from it.
                                IsPortOpen = true;
                                openButton.Text = "Close Port";
                                txtComm.Text = COMname.Replace("COM", "");
                                MessageBox.Show("Port found " + COMname);
                                break;
                            }
                            
                            else
                            {
                                HypotPort.Close();
                            }
                        }
                        else
                        {
                            HypotPort.Close();
                        }
                    }
                }
                catch
                {
                    // Any failure to open, write or read closes the port and moves on to the next
                    // name without reporting.
                    HypotPort.Close();
                }
            }

        }

        [System.Diagnostics.DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            try
            {
                // Each resource is disposed only on an explicit Dispose, and base.Dispose runs in
                // finally even if one of them throws.
                if (disposing && components != null)
                {
                    components.Dispose();
                }
                if (disposing && ReadTimer != null)
                {
                    ReadTimer.Dispose();
                }
                if (disposing && HypotPort != null)
                {
                    HypotPort.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            txtComm = new TextBox();
            txtOut = new TextBox();
            txtIn = new TextBox();
            radCRLF = new RadioButton();
            radCR = new RadioButton();
            radLF = new RadioButton();
            radNone = new RadioButton();
            Label1 = new Label();
            cboBaud = new ComboBox();
            Label2 = new Label();
            Label3 = new Label();
            cboHandshake = new ComboBox();
            Label4 = new Label();
            cboDataBits = new ComboBox();
            Label5 = new Label();
            cboStopBits = new ComboBox();
            cboParity = new ComboBox();
            Label6 = new Label();
            Label7 = new Label();
            Label8 = new Label();
            radOther = new RadioButton();
            txtOther = new TextBox();
            Label9 = new Label();
            Label10 = new Label();
            txtIgnore = new TextBox();
            chkIgnore = new CheckBox();
            autoFindButton = new Button();
            openButton = new Button();
            sendButton = new Button();
            rawBytes = new CheckBox();
            SuspendLayout();
            // 
            // txtComm
            // 
            txtComm.Location = new Point(12, 317);
            txtComm.Name = "txtComm";
            txtComm.Size = new Size(74, 20);
            txtComm.TabIndex = 1;
            // 
            // txtOut
            // 
            txtOut.Location = new Point(182, 26);
            txtOut.Multiline = true;
            txtOut.Name = "txtOut";
            txtOut.Size = new Size(493, 166);
            txtOut.TabIndex = 2;
            // 
            // txtIn
            // 
            txtIn.Location = new Point(182, 227);
            txtIn.Multiline = true;
            txtIn.Name = "txtIn";
            txtIn.ScrollBars = ScrollBars.Vertical;
            txtIn.Size = new Size(493, 213);
            txtIn.TabIndex = 4;
            // 
            // radCRLF
            // 
            radCRLF.AutoSize = true;
            radCRLF.Checked = true;
            radCRLF.Location = new Point(12, 422);
            radCRLF.Name = "radCRLF";
            radCRLF.Size = new Size(64, 17);
            radCRLF.TabIndex = 5;
            radCRLF.TabStop = true;
            radCRLF.Text = "CR + LF";
            radCRLF.UseVisualStyleBackColor = true;
            // 
            // radCR
            // 
            radCR.AutoSize = true;
            radCR.Location = new Point(12, 445);
            radCR.Name = "radCR";
            radCR.Size = new Size(40, 17);
            radCR.TabIndex = 6;
            radCR.TabStop = true;
            radCR.Text = "CR";
            radCR.UseVisualStyleBackColor = true;
            // 
            // radLF
            // 
            radLF.AutoSize = true;
            radLF.Location = new Point(12, 468);
            radLF.Name = "radLF";
            radLF.Size = new Size(37, 17);
            radLF.TabIndex = 7;
            radLF.TabStop = true;
            radLF.Text = "LF";
            radLF.UseVisualStyleBackColor = true;
            // 
            // radNone
            // 
            radNone.AutoSize = true;
            radNone.Location = new Point(12, 399);
            radNone.Name = "radNone";
            radNone.Size = new Size(56, 17);
            radNone.TabIndex = 8;
            radNone.TabStop = true;
            radNone.Text = "NONE";
            radNone.UseVisualStyleBackColor = true;
            // 
            // Label1
            // 
            Label1.AutoSize = true;
            Label1.Location = new Point(12, 383);
            Label1.Name = "Label1";
            Label1.Size = new Size(57, 13);
            Label1.TabIndex = 9;
            Label1.Text = "Terminator";
            // 
            // cboBaud
            // 
            cboBaud.DropDownStyle = ComboBoxStyle.DropDownList;
            cboBaud.FormattingEnabled = true;
            cboBaud.Items.AddRange(new object[] { "1200", "2400", "4800", "9600", "14400", "19200", "28800", "38400", "56000", "57600", "115200" });
            cboBaud.Location = new Point(12, 73);
            cboBaud.Name = "cboBaud";
            cboBaud.Size = new Size(153, 21);
            cboBaud.TabIndex = 10;
            // 
            // Label2
            // 
            Label2.AutoSize = true;
            Label2.Location = new Point(12, 54);
            Label2.Name = "Label2";
            Label2.Size = new Size(32, 13);
            Label2.TabIndex = 11;
            Label2.Text = "Baud";
            // 
            // Label3
            // 
            Label3.AutoSize = true;
            Label3.Location = new Point(12, 97);
            Label3.Name = "Label3";
            Label3.Size = new Size(121, 13);
            Label3.TabIndex = 13;
            Label3.Text = "Handshake/flow control";
            // 
            // cboHandshake
            // 
            cboHandshake.DropDownStyle = ComboBoxStyle.DropDownList;
            cboHandshake.FormattingEnabled = true;
            cboHandshake.Items.AddRange(new object[] { "None", "Xon/Xoff", "RTS", "RTS/Xon/Xoff" });
            cboHandshake.Location = new Point(12, 116);
            cboHandshake.Name = "cboHandshake";
            cboHandshake.Size = new Size(153, 21);
            cboHandshake.TabIndex = 12;
            // 
            // Label4
            // 
            Label4.AutoSize = true;
            Label4.Location = new Point(12, 151);
            Label4.Name = "Label4";
            Label4.Size = new Size(50, 13);
            Label4.TabIndex = 15;
            Label4.Text = "Data Bits";
            // 
            // cboDataBits
            // 
            cboDataBits.DropDownStyle = ComboBoxStyle.DropDownList;
            cboDataBits.FormattingEnabled = true;
            cboDataBits.Items.AddRange(new object[] { "7", "8" });
            cboDataBits.Location = new Point(12, 170);
            cboDataBits.Name = "cboDataBits";
            cboDataBits.Size = new Size(153, 21);
            cboDataBits.TabIndex = 14;
            // 
            // Label5
            // 
            Label5.AutoSize = true;
            Label5.Location = new Point(12, 201);
            Label5.Name = "Label5";
            Label5.Size = new Size(49, 13);
            Label5.TabIndex = 17;
            Label5.Text = "Stop Bits";
            // 
            // cboStopBits
            // 
            cboStopBits.DropDownStyle = ComboBoxStyle.DropDownList;
            cboStopBits.FormattingEnabled = true;
            cboStopBits.Items.AddRange(new object[] { "One", "Two", "One.5" });
            cboStopBits.Location = new Point(12, 220);
            cboStopBits.Name = "cboStopBits";
            cboStopBits.Size = new Size(153, 21);
            cboStopBits.TabIndex = 16;
            // 
            // cboParity
            // 
            cboParity.DropDownStyle = ComboBoxStyle.DropDownList;
            cboParity.FormattingEnabled = true;
            cboParity.Items.AddRange(new object[] { "None", "Odd", "Even", "Mark", "Space" });
            cboParity.Location = new Point(12, 272);
            cboParity.Name = "cboParity";
            cboParity.Size = new Size(153, 21);
            cboParity.TabIndex = 16;
            // 
            // Label6
            // 
            Label6.AutoSize = true;
            Label6.Location = new Point(12, 253);
            Label6.Name = "Label6";
            Label6.Size = new Size(33, 13);
            Label6.TabIndex = 17;
            Label6.Text = "Parity";
            // 
            // Label7
            // 
            Label7.AutoSize = true;
            Label7.Location = new Point(12, 301);
            Label7.Name = "Label7";
            Label7.Size = new Size(66, 13);
            Label7.TabIndex = 18;
            Label7.Text = "Port Number";
            // 
            // Label8
            // 
            Label8.AutoSize = true;
            Label8.Location = new Point(179, 10);
            Label8.Name = "Label8";
            Label8.Size = new Size(101, 13);
            Label8.TabIndex = 19;
            Label8.Text = "Outgoing Messages";
            // 
            // radOther
            // 
            radOther.AutoSize = true;
            radOther.Location = new Point(12, 491);
            radOther.Name = "radOther";
            radOther.Size = new Size(51, 17);
            radOther.TabIndex = 20;
            radOther.TabStop = true;
            radOther.Text = "Other";
            radOther.UseVisualStyleBackColor = true;
            // 
            // txtOther
            // 
            txtOther.Location = new Point(12, 527);
            txtOther.Name = "txtOther";
            txtOther.Size = new Size(245, 20);
            txtOther.TabIndex = 21;
            // 
            // Label9
            // 
            Label9.AutoSize = true;
            Label9.Location = new Point(13, 511);
            Label9.Name = "Label9";
            Label9.Size = new Size(251, 13);
            Label9.TabIndex = 22;
            Label9.Text = "If Other, Enter comma separated list of ASCII values";
            // 
            // Label10
            // 
            Label10.AutoSize = true;
            Label10.Location = new Point(301, 466);
            Label10.Name = "Label10";
            Label10.Size = new Size(37, 13);
            Label10.TabIndex = 26;
            Label10.Text = "Ignore";
            // 
            // txtIgnore
            // 
            txtIgnore.Location = new Point(304, 482);
            txtIgnore.Multiline = true;
            txtIgnore.Name = "txtIgnore";
            txtIgnore.Size = new Size(371, 46);
            txtIgnore.TabIndex = 25;
            txtIgnore.Text = "0CFE6E0B,18FEF10B,18FEBF0B,18FDC40B,0CFE6E0B,18F0010B";
            // 
            // chkIgnore
            // 
            chkIgnore.AutoSize = true;
            chkIgnore.Location = new Point(304, 534);
            chkIgnore.Name = "chkIgnore";
            chkIgnore.Size = new Size(116, 17);
            chkIgnore.TabIndex = 27;
            chkIgnore.Text = "Process Ignore List";
            chkIgnore.UseVisualStyleBackColor = true;
            // 
            // autoFindButton
            // 
            autoFindButton.Location = new Point(12, 24);
            autoFindButton.Name = "autoFindButton";
            autoFindButton.Size = new Size(153, 23);
            autoFindButton.TabIndex = 28;
            autoFindButton.Text = "Auto-Find";
            autoFindButton.UseVisualStyleBackColor = true;
            autoFindButton.Click += CmdAutoFindButtonClick;
            // 
            // openButton
            // 
            openButton.Location = new Point(12, 343);
            openButton.Name = "openButton";
            openButton.Size = new Size(75, 23);
            openButton.TabIndex = 29;
            openButton.Text = "Open Port";
            openButton.UseVisualStyleBackColor = true;
            openButton.Click += CmdOpenButtonClick;
            // 
            // sendButton
            // 
            sendButton.Location = new Point(561, 196);
            sendButton.Name = "sendButton";
            sendButton.Size = new Size(114, 23);
            sendButton.TabIndex = 30;
            sendButton.Text = "Send";
            sendButton.UseVisualStyleBackColor = true;
            sendButton.Click += CmdSendButtonClick;
            // 
            // rawBytes
            // 
            rawBytes.AutoSize = true;
            rawBytes.Location = new Point(598, 459);
            rawBytes.Name = "rawBytes";
            rawBytes.Size = new Size(77, 17);
            rawBytes.TabIndex = 31;
            rawBytes.Text = "Raw Bytes";
            rawBytes.UseVisualStyleBackColor = true;
            // 
            // SerialUtil
            // 
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(687, 567);
            Controls.Add(rawBytes);
            Controls.Add(sendButton);
            Controls.Add(openButton);
            Controls.Add(autoFindButton);
            Controls.Add(chkIgnore);
            Controls.Add(Label10);
            Controls.Add(txtIgnore);
            Controls.Add(Label9);
            Controls.Add(txtOther);
            Controls.Add(radOther);
            Controls.Add(Label8);
            Controls.Add(Label7);
            Controls.Add(Label6);
            Controls.Add(Label5);
            Controls.Add(cboParity);
            Controls.Add(cboStopBits);
            Controls.Add(Label4);
            Controls.Add(cboDataBits);
            Controls.Add(Label3);
            Controls.Add(cboHandshake);
            Controls.Add(Label2);
            Controls.Add(cboBaud);
            Controls.Add(Label1);
            Controls.Add(radNone);
            Controls.Add(radLF);
            Controls.Add(radCR);
            Controls.Add(radCRLF);
            Controls.Add(txtIn);
            Controls.Add(txtOut);
            Controls.Add(txtComm);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "SerialUtil";
            Text = "Serial Util";
            ResumeLayout(false);
            PerformLayout();
        }
    }
}

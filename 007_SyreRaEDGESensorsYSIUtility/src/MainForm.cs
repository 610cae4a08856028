/*
 * A WinForms window that opens a serial or demo port through an embedded YSIInterface control and
 * passes received sensor readings to a receiver supplied by the host. Readings arrive through the
 * static YSIInterface.SensorDataEvent, which is subscribed on load and removed in Dispose. Each
 * reading becomes a SensorDataEntry that is appended to the received list and shown in the import
 * control. The host configures the form through ISensorUtility; demo ports are listed only if
 * EnableDemoMode ran before the port list was filled. Import sends either the newest reading or
 * the selected ones, skipping entries already recorded as imported.
 */
using System;
using System.Collections.Generic;
using System.IO.Ports;
using System.Linq;
using System.Windows.Forms;
using SyreRa.Common;
using SyreRa.EDGE.Helpers;
using log4net;

namespace SyreRa.EDGE.Sensors.YSI.Utility
{
    public class MainForm : Form, ISensorUtility
    {
        #region Member Variables

        /// <summary>
        /// Entries are handed to this receiver on import; it stays null until SetReceiver is
        /// called, and import refuses to run while it is null.
        /// </summary>
        private IReceiverSensorData dmReceiver;
        /// <summary>
        /// Passed by ref into every new SensorDataEntry; stays null if SetSensor was never called.
        /// </summary>
        private Sensor dmSensor;
        /// <summary>
        /// Appended in arrival order, so LastOrDefault gives the newest reading; both lists hold
        /// entry references that are compared with == and Contains.
        /// </summary>
        private List<SensorDataEntry> dmDataEntriesReceived;
        private List<SensorDataEntry> dmDataEntriesImported;
        private string dmText;

        private bool dmDemo;
        #endregion

        #region Static Member Variables

        private static ILog _Log = SyreRa.Common.log4net.GetLogger(typeof(MainForm));
        /// <summary>
        /// These indexes match the order the pages are added in InitializeComponent: the control
        /// page first, then the received-data page.
        /// </summary>
        private static int TAB_INDEX_Control = 0;
        private static int TAB_INDEX_SensorData = 1;
        #endregion

        #region Constructor(s)

        public MainForm()
        {
            this.InitializeComponent();

            this.dmDataEntriesReceived = new List<SensorDataEntry>();
            this.dmDataEntriesImported = new List<SensorDataEntry>();
            // Captured after InitializeComponent so that SetSensor always rebuilds the title from
            // the designer text, never from an already replaced title.
            this.dmText = Text;
        }

        #endregion
        #region Event Handling

        private void MainForm_Load(object sender, EventArgs e)
        {
            this.PopulatePortCombo();

            FDCS_CLIENT.YSIInterface.SensorDataEvent +=
                new FDCS_CLIENT.YSIInterface.SensorDataEventHandler(
                this.SensorDataEvent);
        }
        private void MainForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // A failure is only logged, so it does not escape the closing handler.
            try { ysiInterface.CloseDataPort(); }
            catch (Exception ex) { _Log.Error(ex.Message, ex); }
        }

        private void buttonPortOpen_Click(object sender, EventArgs e)
        {
            if (comboPorts.SelectedItem == null)
            {
                MessageBoxHelper.ShowInfo(Properties.Resources.msg_SelectCOMPort); return;
            }

            // A port counts as a demo port when its name starts with the demo prefix; such ports
            // are in the list only in demo mode.
            bool isDemoPort = comboPorts.SelectedItem.ToString()
                .StartsWith(FDCS_CLIENT.YSIInterface.PORT_DEMO_PREFIX);

            try
            {
                this.ysiInterface.UseDemoPort = isDemoPort;
                this.ysiInterface.SetDataPort(comboPorts.SelectedItem.ToString());
                this.ysiInterface.Start();
            }
            catch (Exception ex)
            {
                _Log.Error(ex.Message, ex);
                SyreRa.Common.Message.Show(ex); 
            }
            // Runs whether or not opening failed, so the buttons follow the port's actual state.
            this.UpdatePortControls();
        }

        private void buttonPortClose_Click(object sender, EventArgs e)
        {
            try { this.ysiInterface.CloseDataPort(); }
            catch (Exception ex)
            {
                _Log.Error(ex.Message, ex);
                SyreRa.Common.Message.Show(ex);
            }
            finally { this.UpdatePortControls(); }
        }

        private void buttonPortRefresh_Click(object sender, EventArgs e)
        {
            this.PopulatePortCombo();
        }

        private void buttonImport_Click(object sender, EventArgs e)
        {
            if (dmReceiver == null) 
            { 
                MessageBoxHelper.ShowInfo(Properties.Resources.msg_NoSensorDataReceiverAssigned); return;
            }

            string invalidReason = string.Empty;
            // The receiver may fill invalidReason; an empty reason falls back to a generic
            // message.
            if (!dmReceiver.IsValidToReceiveSensorData(ref invalidReason)) 
            {
                if (string.IsNullOrEmpty(invalidReason)) { MessageBoxHelper.ShowInfo(Properties.Resources.msg_UnableToImportDataEDGE); return; }
                
                MessageBoxHelper.ShowInfo(string.Format(Properties.Resources.msg_UnableToImportData, invalidReason));
                return; 
            }

            // On the control tab only the newest received reading is a candidate.
            if (tabControl.SelectedIndex == TAB_INDEX_Control)
            {
                SensorDataEntry control = dmDataEntriesReceived.LastOrDefault();
                SensorDataEntry imported = dmDataEntriesImported.LastOrDefault();


                if (control == null) { MessageBoxHelper.ShowInfo(Properties.Resources.msg_NoSensorDataImport); return; }
                // Reference equality: the newest reading is the one imported last, so there is
                // nothing new to send.
                if (control == imported) { MessageBoxHelper.ShowInfo(Properties.Resources.msg_VisibleValuesImported); return; }

                this.ImportSensorData(control);
            }
            else if (tabControl.SelectedIndex == TAB_INDEX_SensorData)
            {
                List<SensorDataEntry> selecteds = ucSensorDataImport.GetSelectedSDEs();
                if (selecteds.Count == 0) { MessageBoxHelper.ShowInfo(Properties.Resources.msg_SelectAtLeast1Item); return; }
                // Already imported entries are dropped; if the whole selection had been imported,
                // the second message is shown.
                selecteds.RemoveAll(sde => dmDataEntriesImported.Contains(sde));
                if (selecteds.Count == 0) { MessageBoxHelper.ShowInfo(Properties.Resources.msg_SelectAtLeastItemThatHasNotImport); return; }

                // Entries reach the receiver in the reverse of GetSelectedSDEs order, e.g. a
                // selection [C, B, A] is imported as A, B, C.
                selecteds.Reverse();
                foreach (SensorDataEntry sde in selecteds) { this.ImportSensorData(sde); }
            }
        }

        private void buttonHide_Click(object sender, EventArgs e)
            { this.Hide(); }

        private void buttonClose_Click(object sender, EventArgs e)
            { this.Close(); }

        private void buttonFakeData_Click(object sender, EventArgs e)
        {
            // The designer hides this button; it feeds one reading through the same handler path
            // that real data uses, keyed by the parameter id for "Temp C".
            string tempParamID = ysiInterface.GetDataParameterId("Temp C");

            if (string.IsNullOrEmpty(tempParamID))
            {
                MessageBox.Show("Unable to generate fake data.");
                return;
            }

            Random rand = new Random();
            // rand.Next(0, 15) yields 0 to 14, so the value is a whole number from 20 to 34.
            string fakeTemp = (20 + rand.Next(0, 15)).ToString();

            this.ysiInterface.RaiseSensorDataEvent(
                this, new string[] { fakeTemp }, new string[] { tempParamID });
        }

        #endregion

        #region ISensorUtility Implementation

        void ISensorUtility.EnableDemoMode()
        {
            this.dmDemo = true;
        }

        void ISensorUtility.SetReceiver(ref IReceiverSensorData rsd)
        {
            this.dmReceiver = rsd;
        }

        void ISensorUtility.SetSensor(ref Sensor sensor)
        {
            this.dmSensor = sensor;
            // Every "YSI" in the title is replaced, e.g. "EDGE YSI Utility" with a sensor named X
            // becomes "EDGE X Utility".
            if (this.dmSensor != null)
            { this.Text = dmText.Replace("YSI", this.dmSensor.Name); }
        }

        Form ISensorUtility.GetForm() { return this; }

        #endregion
        #region Methods

        private void SensorDataEvent(object sender, string[] Data, string[] DataParameters)
        {
            if (Data == null) { return; }

            SensorDataEntry sde = new SensorDataEntry(ref this.dmSensor);
            for (int i = 0; i < Data.Length; i++)
            {
                // The condition means i < Length. Values beyond the parameter array get a
                // positional label, e.g. three values with two parameters label the third "Param
                // 2".
                if (DataParameters != null && DataParameters.Length - 1 >= i)
                {
                    sde.AddEntry(
                        this.ysiInterface.GetDataParameterLabel(DataParameters[i]),
                        Data[i],
                        string.Empty);
                }
                else
                { 
                    sde.AddEntry(string.Format("Param {0}", i), Data[i], string.Empty); 
                }
            }
            
            dmDataEntriesReceived.Add(sde);
            this.ucSensorDataImport.AddSensorDataEntry(ref sde);
        }

        private void PopulatePortCombo()
        {
            this.comboPorts.Items.Clear();

            // The default string sort is not numeric, so "COM10" sorts before "COM2".
            List<string> items = SerialPort.GetPortNames().ToList();
            items.Sort();

            foreach (string s in items)
            { comboPorts.Items.Add(s); }

            if (this.dmDemo)
            {
                // Demo ports are appended after the real ports and are not sorted.
                var demos = FDCS_CLIENT.YSIInterface.GetDemoPorts();

                foreach (string s in demos)
                { comboPorts.Items.Add(s); }
            }

            string defaultComPort = ysiInterface.GetDefaultPort();
            // Items.Clear has already dropped the selection, so if the default port is absent
            // nothing is selected and Open prompts for a port.
            if (comboPorts.Items.Contains(defaultComPort))
            { comboPorts.SelectedItem = defaultComPort; }
        }

        private void UpdatePortControls()
        {
            bool isOpen = false;
            // Any exception is treated as a closed port, so the controls re-enable and another
            // open can be tried.
            try { isOpen = this.ysiInterface.IsDataPortOpen(); }
            catch { isOpen = false; }
            
            this.comboPorts.Enabled = !isOpen;
            this.buttonPortOpen.Enabled = !isOpen;
            this.buttonPortClose.Enabled = isOpen;
            this.buttonPortRefresh.Enabled = !isOpen;
        }

        private void ImportSensorData(SensorDataEntry sde)
        {
            // The entry is recorded as imported before the receiver is called, so it counts as
            // imported even if that call throws.
            dmDataEntriesImported.Add(sde);

            this.dmReceiver.ReceiveSensorDataEntry(ref sde);
            this.ucSensorDataImport.MarkAsImported(ref sde);
        }

        #endregion
        #region Form Designer Stuff

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Removing a new delegate works because delegates compare equal by target and
                // method. Because the event is static, a handler left on it would keep this form
                // referenced.
                FDCS_CLIENT.YSIInterface.SensorDataEvent -=
                    new FDCS_CLIENT.YSIInterface.SensorDataEventHandler(
                    this.SensorDataEvent);
            }
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private System.ComponentModel.IContainer components;
        public FDCS_CLIENT.YSIInterface ysiInterface;
        private System.Windows.Forms.GroupBox groupBoxPort;
        private System.Windows.Forms.TabControl tabControl;
        private System.Windows.Forms.TabPage tabPage1;
        private System.Windows.Forms.TabPage tabPage2;
        private System.Windows.Forms.Button buttonPortClose;
        private System.Windows.Forms.Button buttonPortOpen;
        private System.Windows.Forms.Label labelPort;
        private System.Windows.Forms.ComboBox comboPorts;
        private Controls.ucSensorDataImport ucSensorDataImport;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.Button buttonImport;
        private System.Windows.Forms.Button buttonPortRefresh;
        private System.Windows.Forms.Button buttonFakeData;
        protected System.Windows.Forms.Button buttonHide;
        protected System.Windows.Forms.Button buttonClose;

        /// <summary>
        /// Controls are added to the form as tabControl, groupBox1, groupBoxPort. Docking runs from
        /// the last added, so the port group takes the top, the button bar the bottom, and the tabs
        /// fill the rest.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.groupBoxPort = new System.Windows.Forms.GroupBox();
            this.buttonClose = new System.Windows.Forms.Button();
            this.buttonPortRefresh = new System.Windows.Forms.Button();
            this.comboPorts = new System.Windows.Forms.ComboBox();
            this.labelPort = new System.Windows.Forms.Label();
            this.buttonPortClose = new System.Windows.Forms.Button();
            this.buttonPortOpen = new System.Windows.Forms.Button();
            this.tabControl = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.ysiInterface = new FDCS_CLIENT.YSIInterface();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.ucSensorDataImport = new SyreRa.EDGE.Controls.ucSensorDataImport();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.buttonHide = new System.Windows.Forms.Button();
            this.buttonImport = new System.Windows.Forms.Button();
            this.buttonFakeData = new System.Windows.Forms.Button();
            this.groupBoxPort.SuspendLayout();
            this.tabControl.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.tabPage2.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBoxPort
            // 
            this.groupBoxPort.Controls.Add(this.buttonClose);
            this.groupBoxPort.Controls.Add(this.buttonPortRefresh);
            this.groupBoxPort.Controls.Add(this.comboPorts);
            this.groupBoxPort.Controls.Add(this.labelPort);
            this.groupBoxPort.Controls.Add(this.buttonPortClose);
            this.groupBoxPort.Controls.Add(this.buttonPortOpen);
            this.groupBoxPort.Dock = System.Windows.Forms.DockStyle.Top;
            this.groupBoxPort.Location = new System.Drawing.Point(0, 0);
            this.groupBoxPort.Name = "groupBoxPort";
            this.groupBoxPort.Size = new System.Drawing.Size(706, 86);
            this.groupBoxPort.TabIndex = 2;
            this.groupBoxPort.TabStop = false;
            // 
            // buttonClose
            // 
            this.buttonClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonClose.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F);
            this.buttonClose.Location = new System.Drawing.Point(612, 19);
            this.buttonClose.Name = "buttonClose";
            this.buttonClose.Size = new System.Drawing.Size(87, 48);
            this.buttonClose.TabIndex = 18;
            this.buttonClose.Text = SyreRa.EDGE.My.Resources.Resources.Closes;
            this.buttonClose.UseVisualStyleBackColor = true;
            this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
            // 
            // buttonPortRefresh
            // 
            this.buttonPortRefresh.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F);
            this.buttonPortRefresh.Location = new System.Drawing.Point(493, 19);
            this.buttonPortRefresh.Name = "buttonPortRefresh";
            this.buttonPortRefresh.Size = new System.Drawing.Size(113, 48);
            this.buttonPortRefresh.TabIndex = 17;
            this.buttonPortRefresh.Text = SyreRa.EDGE.My.Resources.Resources.RefreshList;
            this.buttonPortRefresh.UseVisualStyleBackColor = true;
            this.buttonPortRefresh.Click += new System.EventHandler(this.buttonPortRefresh_Click);
            // 
            // comboPorts
            // 
            this.comboPorts.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.comboPorts.FormattingEnabled = true;
            this.comboPorts.Location = new System.Drawing.Point(152, 25);
            this.comboPorts.Name = "comboPorts";
            this.comboPorts.Size = new System.Drawing.Size(121, 24);
            this.comboPorts.TabIndex = 16;
            // 
            // labelPort
            // 
            this.labelPort.AutoSize = true;
            this.labelPort.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelPort.Location = new System.Drawing.Point(11, 29);
            this.labelPort.Name = "labelPort";
            this.labelPort.Size = new System.Drawing.Size(126, 16);
            this.labelPort.TabIndex = 15;
            this.labelPort.Text = "Sensor COM Port";
            // 
            // buttonPortClose
            // 
            this.buttonPortClose.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F);
            this.buttonPortClose.Location = new System.Drawing.Point(386, 19);
            this.buttonPortClose.Name = "buttonPortClose";
            this.buttonPortClose.Size = new System.Drawing.Size(101, 48);
            this.buttonPortClose.TabIndex = 14;
            this.buttonPortClose.Text = SyreRa.EDGE.My.Resources.Resources.Disconnect;
            this.buttonPortClose.UseVisualStyleBackColor = true;
            this.buttonPortClose.Click += new System.EventHandler(this.buttonPortClose_Click);
            // 
            // buttonPortOpen
            // 
            this.buttonPortOpen.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F);
            this.buttonPortOpen.Location = new System.Drawing.Point(298, 19);
            this.buttonPortOpen.Name = "buttonPortOpen";
            this.buttonPortOpen.Size = new System.Drawing.Size(82, 48);
            this.buttonPortOpen.TabIndex = 13;
            this.buttonPortOpen.Text = SyreRa.EDGE.My.Resources.Resources.Connect;
            this.buttonPortOpen.UseVisualStyleBackColor = true;
            this.buttonPortOpen.Click += new System.EventHandler(this.buttonPortOpen_Click);
            // 
            // tabControl
            // 
            this.tabControl.Controls.Add(this.tabPage1);
            this.tabControl.Controls.Add(this.tabPage2);
            this.tabControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControl.ItemSize = new System.Drawing.Size(58, 35);
            this.tabControl.Location = new System.Drawing.Point(0, 86);
            this.tabControl.Name = "tabControl";
            this.tabControl.SelectedIndex = 0;
            this.tabControl.Size = new System.Drawing.Size(706, 560);
            this.tabControl.TabIndex = 4;
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.ysiInterface);
            this.tabPage1.Location = new System.Drawing.Point(4, 39);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage1.Size = new System.Drawing.Size(698, 517);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Text = SyreRa.EDGE.My.Resources.Resources.SensorControl;
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // ysiInterface
            //      
            this.ysiInterface.BackColor = System.Drawing.SystemColors.Control;
            this.ysiInterface.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("ysiInterface.BackgroundImage")));
            this.ysiInterface.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.ysiInterface.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ysiInterface.Location = new System.Drawing.Point(3, 3);
            this.ysiInterface.MinimumSize = new System.Drawing.Size(600, 700);
            this.ysiInterface.Name = "ysiInterface";
            this.ysiInterface.Size = new System.Drawing.Size(692, 700);
            this.ysiInterface.TabIndex = 1;
            this.ysiInterface.UseDemoPort = false;
            // 
            // tabPage2
            // 
            this.tabPage2.Controls.Add(this.ucSensorDataImport);
            this.tabPage2.Location = new System.Drawing.Point(4, 39);
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage2.Size = new System.Drawing.Size(698, 517);
            this.tabPage2.TabIndex = 1;
            this.tabPage2.Text = SyreRa.EDGE.My.Resources.Resources.ReceivedData;
            this.tabPage2.UseVisualStyleBackColor = true;
            // 
            // ucSensorDataImport
            //       
            this.ucSensorDataImport.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ucSensorDataImport.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ucSensorDataImport.Location = new System.Drawing.Point(3, 3);
            this.ucSensorDataImport.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            this.ucSensorDataImport.Name = "ucSensorDataImport";
            this.ucSensorDataImport.Size = new System.Drawing.Size(692, 511);
            this.ucSensorDataImport.TabIndex = 0;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.flowLayoutPanel1);
            this.groupBox1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.groupBox1.Location = new System.Drawing.Point(0, 646);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(706, 80);
            this.groupBox1.TabIndex = 5;
            this.groupBox1.TabStop = false;
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Controls.Add(this.buttonHide);
            this.flowLayoutPanel1.Controls.Add(this.buttonImport);
            this.flowLayoutPanel1.Controls.Add(this.buttonFakeData);
            this.flowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft;
            this.flowLayoutPanel1.Location = new System.Drawing.Point(3, 16);
            this.flowLayoutPanel1.Margin = new System.Windows.Forms.Padding(0);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(700, 61);
            this.flowLayoutPanel1.TabIndex = 0;
            // 
            // buttonHide
            // 
            this.buttonHide.Font = new System.Drawing.Font("Microsoft Sans Serif", 18F);
            this.buttonHide.Location = new System.Drawing.Point(615, 3);
            this.buttonHide.Name = "buttonHide";
            this.buttonHide.Size = new System.Drawing.Size(82, 49);
            this.buttonHide.TabIndex = 14;
            this.buttonHide.Text = SyreRa.EDGE.My.Resources.Resources.Hide;
            this.buttonHide.UseVisualStyleBackColor = true;
            this.buttonHide.Click += new System.EventHandler(this.buttonHide_Click);
            // 
            // buttonImport
            // 
            this.buttonImport.Font = new System.Drawing.Font("Microsoft Sans Serif", 18F);
            this.buttonImport.Location = new System.Drawing.Point(507, 3);
            this.buttonImport.Name = "buttonImport";
            this.buttonImport.Size = new System.Drawing.Size(102, 49);
            this.buttonImport.TabIndex = 13;
            this.buttonImport.Text = SyreRa.EDGE.My.Resources.Resources.Importss;
            this.buttonImport.UseVisualStyleBackColor = true;
            this.buttonImport.Click += new System.EventHandler(this.buttonImport_Click);
            // 
            // buttonFakeData
            // 
            this.buttonFakeData.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonFakeData.Location = new System.Drawing.Point(419, 3);
            this.buttonFakeData.Name = "buttonFakeData";
            this.buttonFakeData.Size = new System.Drawing.Size(82, 49);
            this.buttonFakeData.TabIndex = 15;
            this.buttonFakeData.Text = "FAKE DATA";
            this.buttonFakeData.UseVisualStyleBackColor = true;
            this.buttonFakeData.Visible = false;
            this.buttonFakeData.Click += new System.EventHandler(this.buttonFakeData_Click);
            // 
            // MainForm
            //       
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(706, 726);
            this.ControlBox = false;
            this.Controls.Add(this.tabControl);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.groupBoxPort);
            this.MinimumSize = new System.Drawing.Size(722, 742);
            this.Name = "MainForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "EDGE YSI Utility";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.MainForm_FormClosing);
            this.Load += new System.EventHandler(this.MainForm_Load);
            this.groupBoxPort.ResumeLayout(false);
            this.groupBoxPort.PerformLayout();
            this.tabControl.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.tabPage2.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.flowLayoutPanel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }
}

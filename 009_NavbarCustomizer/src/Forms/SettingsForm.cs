/*
 * A modal settings dialog that shows the plugin configuration in a checkbox and three numeric
 * fields, and saves it back. On Load it reads the config through ConfigManager and uses a default
 * NavbarCustomizerConfig when none comes back. OK builds a fresh config from the controls and
 * saves it. Any exception is shown in a message box: during Load the form then closes, during OK
 * it stays open.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Core.Hashing;
using NavbarCustomizer.Config;

namespace NavbarCustomizer.Forms
{
    public class SettingsForm : Form
    {
        private IContainer components;
        private CheckBox cbEnable;
        private Button btnCancel;
        private Button btnOK;
        private NumericUpDown nudImageWidth;
        private NumericUpDown nudImageHeight;
        private NumericUpDown nudFontSize;
        private Label lblImageDimension;
        private Label lblPixel1;
        private Label lblWidth;
        private Label lblPixel2;
        private Label lblHeight;
        private Label lblPoint;

        public SettingsForm()
        {
            InitializeComponent();
        }

        private void SettingsForm_Load(object sender, EventArgs e)
        {
            try
            {
                var configManager = new ConfigManager();
                NavbarCustomizerConfig config;

                config = (NavbarCustomizerConfig)configManager.LoadConfig();
                if (config == null)
                {
                    config = new NavbarCustomizerConfig();
                }

                cbEnable.Checked = config.EnableNavbarCustomizer;
                // Values outside the NumericUpDown range of 0 to 999999 throw, which lands in the
                // catch below and closes the form.
                nudImageHeight.Value = config.ImageHeight;
                nudImageWidth.Value = config.ImageWidth;
                nudFontSize.Value = config.FontSize;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                Close();
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            try
            {
                var configManager = new ConfigManager();
                var config = new NavbarCustomizerConfig();

                config.EnableNavbarCustomizer = cbEnable.Checked;
                // Decimal-to-int casts cannot overflow, because each field's Maximum is 999999.
                config.ImageHeight = (int)nudImageHeight.Value;
                config.ImageWidth = (int)nudImageWidth.Value;
                config.FontSize = (int)nudFontSize.Value;

                configManager.SaveConfig(config);
                // Setting DialogResult closes a modal form; when saving throws, this line is
                // skipped and the dialog stays open for another try.
                DialogResult = DialogResult.OK;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        /// <summary>
        /// The components container is released only on an explicit Dispose, not from a finalizer.
        /// </summary>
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

        private static string GetLocalizedString(int id)
        {
            // Control names and captions come from numeric ids through this call, cast to string.
            return (string)CryptoHelpers.DecodeStringById(id);
        }

        private void InitializeComponent()
        {
            cbEnable = new CheckBox();
            btnCancel = new Button();
            btnOK = new Button();
            nudImageWidth = new NumericUpDown();
            nudImageHeight = new NumericUpDown();
            nudFontSize = new NumericUpDown();
            lblImageDimension = new Label();
            lblPixel1 = new Label();
            lblWidth = new Label();
            lblPixel2 = new Label();
            lblHeight = new Label();
            lblPoint = new Label();
            ((ISupportInitialize)nudImageWidth).BeginInit();
            ((ISupportInitialize)nudImageHeight).BeginInit();
            ((ISupportInitialize)nudFontSize).BeginInit();
            SuspendLayout();

            cbEnable.AutoSize = true;
            cbEnable.Location = new Point(12, 12);
            cbEnable.Name = "cbEnable";
            cbEnable.Size = new Size(148, 17);
            cbEnable.TabIndex = 0;
            cbEnable.Text = "Enable NavbarCustomizer plugin";
            cbEnable.UseVisualStyleBackColor = true;

            btnCancel.Location = new Point(292, 148);
            btnCancel.Name = GetLocalizedString(730);
            btnCancel.Size = new Size(75, 23);
            btnCancel.TabIndex = 6;
            btnCancel.Text = GetLocalizedString(752);
            btnCancel.UseVisualStyleBackColor = true;
            btnCancel.Click += new EventHandler(btnCancel_Click);

            btnOK.Location = new Point(211, 148);
            btnOK.Name = GetLocalizedString(770);
            btnOK.Size = new Size(75, 23);
            btnOK.TabIndex = 5;
            btnOK.Text = GetLocalizedString(788);
            btnOK.UseVisualStyleBackColor = true;
            btnOK.Click += new EventHandler(btnOK_Click);

            nudImageWidth.Location = new Point(134, 50);
            nudImageWidth.Maximum = new decimal(new int[] { 999999, 0, 0, 0 });
            nudImageWidth.Name = "nudImageWidth";
            nudImageWidth.Size = new Size(66, 20);
            nudImageWidth.TabIndex = 7;

            nudImageHeight.Location = new Point(134, 76);
            nudImageHeight.Maximum = new decimal(new int[] { 999999, 0, 0, 0 });
            nudImageHeight.Name = "nudImageHeight";
            nudImageHeight.Size = new Size(66, 20);
            nudImageHeight.TabIndex = 8;

            nudFontSize.Location = new Point(134, 102);
            nudFontSize.Maximum = new decimal(new int[] { 999999, 0, 0, 0 });
            nudFontSize.Name = "nudFontSize";
            nudFontSize.Size = new Size(66, 20);
            nudFontSize.TabIndex = 9;
            nudFontSize.Visible = false;

            lblImageDimension.AutoSize = true;
            lblImageDimension.Location = new Point(18, 52);
            lblImageDimension.Name = "lblImageDimension";
            lblImageDimension.Size = new Size(101, 13);
            lblImageDimension.TabIndex = 10;
            lblImageDimension.Text = "Image maximum dimension";

            lblPixel1.AutoSize = true;
            lblPixel1.Location = new Point(18, 78);
            lblPixel1.Name = "lblPixel1";
            lblPixel1.Size = new Size(105, 13);
            lblPixel1.TabIndex = 10;
            lblPixel1.Text = "pixel";

            lblWidth.AutoSize = true;
            lblWidth.Location = new Point(18, 104);
            lblWidth.Name = "lblWidth";
            lblWidth.Size = new Size(84, 13);
            lblWidth.TabIndex = 10;
            lblWidth.Text = "Width";
            lblWidth.Visible = false;

            lblPixel2.AutoSize = true;
            lblPixel2.Location = new Point(206, 52);
            lblPixel2.Name = "lblPixel2";
            lblPixel2.Size = new Size(18, 13);
            lblPixel2.TabIndex = 10;
            lblPixel2.Text = "pixel";

            lblHeight.AutoSize = true;
            lblHeight.Location = new Point(206, 78);
            lblHeight.Name = "lblHeight";
            lblHeight.Size = new Size(18, 13);
            lblHeight.TabIndex = 10;
            lblHeight.Text = "pixel";

            lblPoint.AutoSize = true;
            lblPoint.Location = new Point(206, 104);
            lblPoint.Name = "lblPoint";
            lblPoint.Size = new Size(16, 13);
            lblPoint.TabIndex = 10;
            lblPoint.Text = "pt";
            lblPoint.Visible = false;

            AutoScaleDimensions = new SizeF(6f, 13f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(377, 183);
            Controls.Add(lblPoint);
            Controls.Add(lblHeight);
            Controls.Add(lblPixel2);
            Controls.Add(lblWidth);
            Controls.Add(lblPixel1);
            Controls.Add(lblImageDimension);
            Controls.Add(nudFontSize);
            Controls.Add(nudImageHeight);
            Controls.Add(nudImageWidth);
            Controls.Add(btnCancel);
            Controls.Add(btnOK);
            Controls.Add(cbEnable);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            Name = GetLocalizedString(1120);
            StartPosition = FormStartPosition.CenterParent;
            Text = "Settings";
            Load += new EventHandler(SettingsForm_Load);
            ((ISupportInitialize)nudImageWidth).EndInit();
            ((ISupportInitialize)nudImageHeight).EndInit();
            ((ISupportInitialize)nudFontSize).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }
    }
}

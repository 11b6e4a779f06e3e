/*
 * Shows a small always-on-top wait box. The constructor stores the caption and builds the designer
 * image list. Design then shrinks and positions the form and adds an icon, after which the
 * constructor shows and refreshes it at once and returns, leaving closing to the caller. Painter
 * draws the border and the white caption on every repaint.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;

namespace JalvaTec 
{
    public class FrmHourglass : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.ImageList imageList;

        /// <summary>
        /// Used when the constructor gets a null or empty caption; a caption that is given has its
        /// trailing whitespace trimmed.
        /// </summary>
        private string _dialogCaption = "Lütfen bekleyiniz . .";


    

        public FrmHourglass(Form container, string dialogCaption)
        {
            if (!string.IsNullOrEmpty(dialogCaption))
                _dialogCaption = dialogCaption.TrimEnd();

            // InitializeComponent must come first, because Design reads imageList.Images[0].
            // Refresh paints synchronously, so the box is visible even if the caller then blocks
            // the UI thread.
            InitializeComponent();
            Design(container);
            Show();
            this.Refresh();
        }

        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof( FrmHourglass ));
            this.imageList = new System.Windows.Forms.ImageList(this.components);
            this.SuspendLayout();

            this.imageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)resources.GetObject("imageList.ImageStream"));
            this.imageList.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList.Images.SetKeyName(0, "settings_16x16.gif");
            //
            // FrmHourglass
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(292, 273);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "FrmHourglass";
            this.ResumeLayout(false);

        }
        #endregion


      
        private void Design(Form container)
        {
            this.ClientSize = new Size(150, 35);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            if (container == null)
            {
                this.StartPosition = FormStartPosition.CenterScreen;
            }
            else
            {
                this.StartPosition = FormStartPosition.Manual;
                int l;
                int t;
                // A child's Left and Top are relative to its parent, so the parent's origin is
                // used while the size still comes from the container. For example, Left 100 and
                // Width 800 with a box 156 wide gives 100 + 322 = 422.
                if (container.Parent == null)
                {
                    l = container.Left;
                    t = container.Top;
                }
                else
                {
                    l = container.Parent.Left;
                    t = container.Parent.Top;
                }
                this.Left = l + (container.Width - this.Width) / 2;
                this.Top = t + (container.Height - this.Height) / 2; 

                
            }
            this.TopMost = true;
            this.ShowInTaskbar = false;
            this.ControlBox = false;
            this.Paint += new PaintEventHandler(Painter);

            PictureBox pb = new PictureBox();
            BackColor = Color.Gray;
            pb.Size = new Size(16, 16);
            // 35 / 2 - 8 = 9, so the 16-pixel icon spans rows 9 to 25 and sits vertically centred.
            pb.Location = new Point(8, ClientSize.Height / 2 - 8);
            pb.Image = imageList.Images[0];
            Controls.Add(pb);
        }

        private void Painter(object sender, PaintEventArgs e)
        {
            // Draw menu borders
            Rectangle rc = this.ClientRectangle;

            rc.Inflate(-1, -1);
            
           

            StringFormat fmt = new StringFormat();
            try
            {
                fmt.Alignment = StringAlignment.Center;
                fmt.LineAlignment = StringAlignment.Center;
                fmt.Trimming = StringTrimming.EllipsisCharacter;
                ControlPaint.DrawBorder(e.Graphics, rc, Color.FromArgb(140, 116, 100), ButtonBorderStyle.Solid);
                rc.X += 20;
                rc.Width -= 15;
                // With the 150x35 client area, the inflated rectangle is 148x33 at (1,1). Halving
                // gives height 16, and Y becomes 1 + 8 = 9, the same band as the icon.
                rc.Height /= 2;
                rc.Y += rc.Height / 2;
                using (Font font = new Font("Arial", 9, FontStyle.Bold))
                    e.Graphics.DrawString(_dialogCaption, font, Brushes.White, rc, fmt);
            }
            finally
            {
                fmt.Dispose();
            }
        }
    }
}

/*
 * A user control that shows Clear, Apply and Close buttons along its top edge and re-raises their
 * clicks as the ClearClicked, ApplyClicked and CloseClicked events. All three buttons share one
 * click handler, and a Resize handler keeps them pinned to the top-right corner.
 */
using System;
using System.Windows.Forms;

namespace LANVARIO.Map.Controls 
{
	public partial class BaseForm : UserControl 
    {
        public Button ClearButton
        {
            get { return this.buttonClear; }
        }

        public event CloseEventHandler CloseClicked;
        public event ApplyEventHandler ApplyClicked;
        public event ClearEventHandler ClearClicked;

        public BaseForm() 
        {
            this.InitializeComponent();
            this.buttonApply.Click += (this.onButtonClicked);
            this.buttonClear.Click += (this.onButtonClicked);
            this.buttonClose.Click += (this.onButtonClicked);
            // Buttons are placed right to left, each from the Left of the one placed just before
            // it, so this order must hold. With Width 247, Close goes to x 222, Apply to 222 - 43
            // = 179, and Clear to 179 - 41 = 138.
            this.Resize += delegate 
            {
                this.buttonClose.Location = new System.Drawing.Point(Width - 25, 1);
                this.buttonApply.Location = new System.Drawing.Point(this.buttonClose.Left - (this.buttonApply.Width + 2), 1);
                this.buttonClear.Location = new System.Drawing.Point(this.buttonApply.Left - (this.buttonClear.Width + 2), 1);

                // Workaround for the "shrinking title tower" bug
                this.buttonApply.Size = new System.Drawing.Size(41, 19);
                this.buttonClear.Size = new System.Drawing.Size(39, 19);
                this.buttonClose.Size = new System.Drawing.Size(19, 19);
            };
		}

        private void onButtonClicked(object sender, EventArgs e) 
        {
            // The event is chosen by the Name strings set in InitializeComponent, so renaming a
            // button there stops its event. An event with no subscribers is skipped.
            switch ( (sender as Button).Name ) 
            {
                case "buttonClear": 
                if ( this.ClearClicked != null ) 
                {
                    ClearClicked( sender, e );
                }
                break;
                    
                case "buttonApply": 
                if ( this.ApplyClicked != null ) 
                {
                    ApplyClicked( sender, e );
                }
                break;

                case "buttonClose": 
                if ( this.CloseClicked != null ) 
                {
                    CloseClicked( sender, e );
                }
                break;
            }
        }

    }
}

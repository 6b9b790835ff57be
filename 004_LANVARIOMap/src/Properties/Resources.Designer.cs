namespace LANVARIO.Map.Properties
{
    [System.CodeDom.Compiler.GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"), System.Diagnostics.DebuggerNonUserCode, System.Runtime.CompilerServices.CompilerGenerated]
    internal class Resources
    {
        private static System.Resources.ResourceManager resourceMan;

        private static System.Globalization.CultureInfo resourceCulture;

        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (LANVARIO.Map.Properties.Resources.resourceMan == null)
                {
                    LANVARIO.Map.Properties.Resources.resourceMan = new System.Resources.ResourceManager("LANVARIO.Map.Properties.Resources", typeof(LANVARIO.Map.Properties.Resources).Assembly);
                }
                return LANVARIO.Map.Properties.Resources.resourceMan;
            }
        }

        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static System.Globalization.CultureInfo Culture
        {
            get
            {
                return LANVARIO.Map.Properties.Resources.resourceCulture;
            }
            set
            {
                LANVARIO.Map.Properties.Resources.resourceCulture = value;
            }
        }

        internal static System.Drawing.Bitmap Apply_Image
        {
            get
            {
                object @object = LANVARIO.Map.Properties.Resources.ResourceManager.GetObject("Apply.Image", LANVARIO.Map.Properties.Resources.resourceCulture);
                return (System.Drawing.Bitmap)@object;
            }
        }

        internal static byte[] arrow_rm
        {
            get
            {
                object @object = LANVARIO.Map.Properties.Resources.ResourceManager.GetObject("arrow_rm", LANVARIO.Map.Properties.Resources.resourceCulture);
                return (byte[])@object;
            }
        }

        internal static System.Drawing.Bitmap Clear_Image
        {
            get
            {
                object @object = LANVARIO.Map.Properties.Resources.ResourceManager.GetObject("Clear.Image", LANVARIO.Map.Properties.Resources.resourceCulture);
                return (System.Drawing.Bitmap)@object;
            }
        }

        internal static System.Drawing.Bitmap Close
        {
            get
            {
                object @object = LANVARIO.Map.Properties.Resources.ResourceManager.GetObject("Close", LANVARIO.Map.Properties.Resources.resourceCulture);
                return (System.Drawing.Bitmap)@object;
            }
        }

        internal static System.Drawing.Bitmap Close_Image
        {
            get
            {
                object @object = LANVARIO.Map.Properties.Resources.ResourceManager.GetObject("Close.Image", LANVARIO.Map.Properties.Resources.resourceCulture);
                return (System.Drawing.Bitmap)@object;
            }
        }

        internal static System.Drawing.Bitmap cornerImg
        {
            get
            {
                object @object = LANVARIO.Map.Properties.Resources.ResourceManager.GetObject("cornerImg", LANVARIO.Map.Properties.Resources.resourceCulture);
                return (System.Drawing.Bitmap)@object;
            }
        }

        internal static byte[] MapInfoWebDistance
        {
            get
            {
                object @object = LANVARIO.Map.Properties.Resources.ResourceManager.GetObject("MapInfoWebDistance", LANVARIO.Map.Properties.Resources.resourceCulture);
                return (byte[])@object;
            }
        }

        internal static System.Drawing.Bitmap Maximize_Image
        {
            get
            {
                object @object = LANVARIO.Map.Properties.Resources.ResourceManager.GetObject("Maximize.Image", LANVARIO.Map.Properties.Resources.resourceCulture);
                return (System.Drawing.Bitmap)@object;
            }
        }

        internal static System.Drawing.Bitmap Minimise_Image
        {
            get
            {
                object @object = LANVARIO.Map.Properties.Resources.ResourceManager.GetObject("Minimise.Image", LANVARIO.Map.Properties.Resources.resourceCulture);
                return (System.Drawing.Bitmap)@object;
            }
        }

        internal static System.Drawing.Bitmap saveHS
        {
            get
            {
                object @object = LANVARIO.Map.Properties.Resources.ResourceManager.GetObject("saveHS", LANVARIO.Map.Properties.Resources.resourceCulture);
                return (System.Drawing.Bitmap)@object;
            }
        }

        internal Resources()
        {
        }
    }
}

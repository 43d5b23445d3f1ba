using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;

namespace GenialSiS
{
    [GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [DebuggerNonUserCode()]
    internal class Resources
    {
        private static System.Resources.ResourceManager resourceMan;

        private static System.Globalization.CultureInfo resourceCulture;

        internal Resources()
        {
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                {
                    var temp = new System.Resources.ResourceManager("GenialSiS.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }

                return resourceMan;
            }
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static System.Globalization.CultureInfo Culture
        {
            get
            {
                return resourceCulture;
            }

            set
            {
                resourceCulture = value;
            }
        }

        internal static System.Drawing.Bitmap floppy_disk
        {
            get
            {
                object obj = ResourceManager.GetObject("floppy-disk", resourceCulture);
                return (Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap floppy_disk1
        {
            get
            {
                object obj = ResourceManager.GetObject("floppy-disk1", resourceCulture);
                return (Bitmap)obj;
            }
        }

        internal static System.Drawing.Bitmap paypal_donation
        {
            get
            {
                object obj = ResourceManager.GetObject("paypal-donation", resourceCulture);
                return (Bitmap)obj;
            }
        }
    }
}

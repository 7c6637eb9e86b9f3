// Plain stand-in for part of the Infragistics.Win library, which can't be had: the border colour that
// three-dimensional borders are shaded from and the background image of a resolved appearance.

using System.Drawing;

namespace Infragistics.Win
{
    public partial struct AppearanceData
    {
        private Color borderColor3DBase;
        private Image imageBackground;

        public Color BorderColor3DBase { get { return borderColor3DBase; } set { borderColor3DBase = value; Set(AppearancePropFlags.BorderColor3DBase); } }
        public Image ImageBackground { get { return imageBackground; } set { imageBackground = value; Set(AppearancePropFlags.ImageBackground); } }
    }
}

// Stand-in for VSControls.UxTabControl, a themed TabControl of an outside library that no
// registry serves. The Browser uses only TabControl members, so this is a plain TabControl.
using System.Windows.Forms;

namespace VSControls
{
    public class UxTabControl : TabControl
    {
    }
}

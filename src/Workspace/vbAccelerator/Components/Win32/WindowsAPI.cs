/*
 * Wraps user32 calls that list window handles and bring a window to the foreground. Each
 * GetWindows call replaces Items with a fresh collection, then has EnumWindows or EnumChildWindows
 * call WindowEnum once per window. WindowEnum passes each handle to the overridable OnWindowEnum;
 * a true result continues the enumeration and false stops it. The base OnWindowEnum adds every
 * handle it is given. The two flag enums hold Win32 window-style and extended-style bit values.
 */
using System;
using System.Runtime.InteropServices;
namespace vbAccelerator.Components.Win32
{
    /// <summary>
    /// Summary description for EnumWindows.
    /// </summary>
    public class EnumWindows
    {
        private delegate int EnumWindowsProc(IntPtr hwnd, int lParam);

        /// <summary>
        /// Null until the first GetWindows call, and replaced by each later call.
        /// </summary>
        private EnumWindowsCollection items;

        public EnumWindowsCollection Items
        {
            get
            {
                return items;
            }
        }

        /// <summary>
        /// The native return value is discarded, so a refused request is not reported.
        /// </summary>
        public void SetForegroundWindow( IntPtr wnd )
        {
            // Bring the window to the foreground
            UnManagedMethods.SetForegroundWindow( wnd );
        }


        public void GetWindows()
        {
            items = new EnumWindowsCollection();
            // EnumWindows returns only after enumeration ends, so the delegate created inline
            // stays reachable for every callback.
            UnManagedMethods.EnumWindows( new EnumWindowsProc( WindowEnum ), 0 );
        }

        /// <summary>
        /// EnumChildWindows also visits descendants of the children, not just direct children.
        /// </summary>
        public void GetWindows( IntPtr hWndParent )
        {
            items = new EnumWindowsCollection();
            UnManagedMethods.EnumChildWindows( hWndParent,
               new EnumWindowsProc( WindowEnum ), 0 );
        }

        /// <summary>
        /// Turns the bool into the nonzero or zero value the native enumerator reads as continue or
        /// stop.
        /// </summary>
        private int WindowEnum( IntPtr hWnd, int lParam )
        {
            if ( OnWindowEnum( hWnd ) )
            {
                return 1;
            }
            else
            {
                return 0;
            }
        }

        /// <summary>
        /// A subclass can override this to filter handles or return false to end the enumeration
        /// early.
        /// </summary>
        protected virtual bool OnWindowEnum( IntPtr hWnd )
        {
            items.Add( hWnd );
            return true;
        }
        
        /// <summary>
        /// Every caller here passes 0 as lParam.
        /// </summary>
        private class UnManagedMethods
        {

            [DllImport( "user32" )]
            public static extern int EnumWindows( EnumWindowsProc lpEnumFunc,
               int lParam );
            [DllImport( "user32" )]
            public static extern int EnumChildWindows( IntPtr hWndParent,
               EnumWindowsProc lpEnumFunc, int lParam );
            [DllImport( "user32.dll" )]
            public static extern int SetForegroundWindow( IntPtr hWnd );
        }
    }

    /// <summary>
    /// Represents a Read only collection of EnumWindowsItem objects.
    /// </summary>
    public class EnumWindowsCollection : System.Collections.ReadOnlyCollectionBase
    {
        /// <summary>
        /// Wraps the handle in an EnumWindowsItem; this is the only way in, since the base exposes
        /// no public add.
        /// </summary>
        public void Add( IntPtr hWnd )
        {
            EnumWindowsItem wnd = new EnumWindowsItem( hWnd );
            InnerList.Add( wnd );
        }

        /// <summary>
        /// Casts the stored object back; an out-of-range index throws from InnerList.
        /// </summary>
        public EnumWindowsItem this[int index]
        {
            get
            {
                return ( (EnumWindowsItem)( InnerList[index] ) );
            }
        }
    }

    /// <summary>
    /// WS_EX_LEFT, WS_EX_LTRREADING and WS_EX_RIGHTSCROLLBAR are zero defaults, so HasFlag on them
    /// is always true.
    /// </summary>
    [Flags]
    public enum ExtendedWindowStyleFlags : int
    {
        WS_EX_DLGMODALFRAME =
        0x00000001,
        WS_EX_NOPARENTNOTIFY =
        0x00000004,
        WS_EX_TOPMOST =
        0x00000008,
        WS_EX_ACCEPTFILES =
        0x00000010,
        WS_EX_TRANSPARENT =
        0x00000020,
        WS_EX_MDICHILD =
        0x00000040,
        WS_EX_TOOLWINDOW =
        0x00000080,
        WS_EX_WINDOWEDGE =
        0x00000100,
        WS_EX_CLIENTEDGE =
        0x00000200,
        WS_EX_CONTEXTHELP =
        0x00000400,

        WS_EX_RIGHT =
        0x00001000,
        WS_EX_LEFT =
        0x00000000,
        WS_EX_RTLREADING =
        0x00002000,
        WS_EX_LTRREADING =
        0x00000000,
        WS_EX_LEFTSCROLLBAR =
        0x00004000,
        WS_EX_RIGHTSCROLLBAR =
        0x00000000,

        WS_EX_CONTROLPARENT =
        0x00010000,
        WS_EX_STATICEDGE =
        0x00020000,
        WS_EX_APPWINDOW =
        0x00040000,
        WS_EX_LAYERED =
        0x00080000,
        WS_EX_NOINHERITLAYOUT =
        0x00100000, // Disable inheritence of mirroring by children

        WS_EX_COMPOSITED = 0x02000000,
        WS_EX_LAYOUTRTL = 0x00400000, // Right to left mirroring
        WS_EX_NOACTIVATE = 0x08000000
    }

    /// <summary>
    /// The type is uint because WS_POPUP uses the top bit. WS_MINIMIZEBOX equals WS_GROUP and
    /// WS_MAXIMIZEBOX equals WS_TABSTOP, so ToString may show either name.
    /// </summary>
    [Flags]
    public enum WindowStyleFlags : uint
    {
        WS_OVERLAPPED =
        0x00000000,
        WS_POPUP =
        0x80000000,
        WS_CHILD =
        0x40000000,
        WS_MINIMIZE =
        0x20000000,
        WS_VISIBLE =
        0x10000000,
        WS_DISABLED =
        0x08000000,
        WS_CLIPSIBLINGS =
        0x04000000,
        WS_CLIPCHILDREN =
        0x02000000,
        WS_MAXIMIZE =
        0x01000000,
        WS_BORDER =
        0x00800000,
        WS_DLGFRAME =
        0x00400000,
        WS_VSCROLL =
        0x00200000,
        WS_HSCROLL =
        0x00100000,
        WS_SYSMENU =
        0x00080000,
        WS_THICKFRAME =
        0x00040000,
        WS_GROUP =
        0x00020000,
        WS_TABSTOP =
        0x00010000,
        WS_MINIMIZEBOX =
        0x00020000,
        WS_MAXIMIZEBOX =
        0x00010000
    }



}

// The Win32 list view messages, structures and calls VirtualListView uses, which the part did not hold, as the
// Windows SDK defines them. They need the Windows user32 library, so the native list only runs on Windows.
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace DorroTo.VirtualListView
{
    internal static class WindowsFunction
    {
        public const int SB_VERT = 1;

        [DllImport("user32.dll")]
        public static extern int SendMessage(IntPtr hWnd, int msg, int wParam, int lParam);
        [DllImport("user32.dll")]
        public static extern int SendMessage(IntPtr hWnd, int msg, int wParam, ref RECT lParam);
        [DllImport("user32.dll", CharSet = CharSet.Unicode)]
        public static extern int SendMessage(IntPtr hWnd, int msg, int wParam, ref LV_COLUMN lParam);
        [DllImport("user32.dll", EntryPoint = "SendMessage")]
        public static extern int SendMessagePtr(IntPtr hWnd, int msg, int wParam, IntPtr lParam);
        [DllImport("user32.dll")]
        public static extern int GetScrollPos(IntPtr hWnd, int nBar);
        [DllImport("user32.dll")]
        public static extern IntPtr BeginPaint(IntPtr hWnd, ref PAINTSTRUCT ps);
        [DllImport("user32.dll")]
        public static extern bool EndPaint(IntPtr hWnd, ref PAINTSTRUCT ps);
    }

    internal static class WM
    {
        public const int PAINT = 0x000F;
        public const int ERASEBKGND = 0x0014;
    }

    internal static class LVM
    {
        public const int GETNEXTITEM = 0x100C;
        public const int GETITEMRECT = 0x100E;
        public const int HITTEST = 0x1012;
        public const int ENSUREVISIBLE = 0x1013;
        public const int GETHEADER = 0x101F;
        public const int GETTOPINDEX = 0x1027;
        public const int GETCOUNTPERPAGE = 0x1028;
        public const int SETITEMSTATE = 0x102B;
        public const int GETITEMSTATE = 0x102C;
        public const int SETITEMCOUNT = 0x102F;
        public const int GETSELECTEDCOUNT = 0x1032;
        public const int SETEXTENDEDLISTVIEWSTYLE = 0x1036;
        public const int GETSUBITEMRECT = 0x1038;
    }

    internal static class HDM
    {
        public const int GETITEMRECT = 0x1207;
    }

    internal static class NM
    {
        public const int CLICK = -2;
        public const int CUSTOMDRAW = -12;
        public const int CACHEHINT = -113;   // LVN_ODCACHEHINT
    }

    internal static class CDDS
    {
        public const int PREPAINT = 0x1;
        public const int ITEM = 0x10000;
        public const int ITEMPREPAINT = ITEM | PREPAINT;
        public const int SUBITEM = 0x20000;
    }

    internal static class CDRF
    {
        public const int SKIPDEFAULT = 0x4;
        public const int NOTIFYITEMDRAW = 0x20;
        public const int NOTIFYSUBITEMDRAW = 0x20;
    }

    internal static class LVIS { public const int SELECTED = 0x2; }
    internal static class LVIF { public const int STATE = 0x8; }
    internal static class LVNI { public const int SELECTED = 0x2; }
    internal static class LVS_EX { public const int CHECKBOXES = 0x4; }
    internal static class LVHT { public const int ONITEMSTATEICON = 0x8; }

    /// <summary>The part of an item that LVM_GETITEMRECT and LVM_GETSUBITEMRECT measure.</summary>
    internal static class CO
    {
        public const int BOUNDS = 0;
        public const int ICON = 1;
    }

    internal enum EScrollBarCommands
    {
        SB_LINEUP = 0,
        SB_LINEDOWN = 1,
        SB_PAGEUP = 2,
        SB_PAGEDOWN = 3,
        SB_ENDSCROLL = 8,
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct RECT
    {
        public int left, top, right, bottom;
        public static implicit operator Rectangle(RECT r) { return Rectangle.FromLTRB(r.left, r.top, r.right, r.bottom); }
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct PAINTSTRUCT
    {
        public IntPtr hdc;
        public bool fErase;
        public RECT rcPaint;
        public bool fRestore;
        public bool fIncUpdate;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 32)]
        public byte[] rgbReserved;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct NMHDR
    {
        public IntPtr hwndFrom;
        public IntPtr idFrom;
        public int code;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct NMCUSTOMDRAW
    {
        public NMHDR hdr;
        public int dwDrawStage;
        public IntPtr hdc;
        public RECT rc;
        public IntPtr dwItemSpec;
        public int uItemState;
        public IntPtr lItemlParam;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct NMLVCUSTOMDRAW
    {
        public NMCUSTOMDRAW nmcd;
        public int clrText;
        public int clrTextBk;
        public int iSubItem;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct NMLVCACHEHINT
    {
        public NMHDR hdr;
        public int iFrom;
        public int iTo;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct NMLISTVIEW
    {
        public NMHDR hdr;
        public int iItem;
        public int iSubItem;
        public int uNewState;
        public int uOldState;
        public int uChanged;
        public Point ptAction;
        public IntPtr lParam;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct LVHITTESTINFO
    {
        public Point pt;
        public int flags;
        public int iItem;
        public int iSubItem;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct LVITEM
    {
        public int mask;
        public int iItem;
        public int iSubItem;
        public int state;
        public int stateMask;
        public IntPtr pszText;
        public int cchTextMax;
        public int iImage;
        public IntPtr lParam;
        public int iIndent;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal struct LV_COLUMN
    {
        public int mask;
        public int fmt;
        public int cx;
        public IntPtr pszText;
        public int cchTextMax;
        public int iSubItem;
        public int iImage;
        public int iOrder;
    }
}

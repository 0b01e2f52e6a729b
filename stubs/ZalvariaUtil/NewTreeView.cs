// Stand-in for the maker's utility library, written from the callers.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ZalvariaUtil;

public class NewTreeView : TreeView
{
    protected override void WndProc(ref Message m)
    {
        if (m.Msg == 0x203 && CheckBoxes)
        {
            var lParam = m.LParam.ToInt64();
            var hit = HitTest(new Point((short)(lParam & 0xFFFF), (short)((lParam >> 16) & 0xFFFF)));
            if (hit.Location == TreeViewHitTestLocations.StateImage)
            {
                m.Result = IntPtr.Zero;
                return;
            }
        }
        base.WndProc(ref m);
    }
}

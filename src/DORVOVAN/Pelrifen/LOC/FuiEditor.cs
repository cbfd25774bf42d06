using System;
using System.Windows.Forms;

namespace DORVOVAN.Pelrifen.LOC
{
    public static class FuiEditor
    {
        public static class MainThread
        {
            /// <summary>
            /// Runs the action on the thread that owns the control.
            /// </summary>
            public static void Invoke(Control control, Action action)
            {
                if (control.InvokeRequired) control.Invoke(action);
                else action();
            }
        }
    }
}

using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Microsoft.WindowsCE.Forms;

namespace InTheHand.WindowsMobile.PocketOutlook
{
    /// <summary>
    /// Represents the method that will handle events that report on changes to the data contained in 
    /// Outlook.Appointments, Outlook.Contacts and Outlook.Tasks. 
    /// </summary>
    /// <param name="sender">The source of the event.</param>
    /// <param name="e">A PimEventArgs instance that contains the event data.</param>
    public delegate void PimEventHandler(object sender, PimEventArgs e);

    /// <summary>
    /// This Class is used internally to handle notifications from the Appointments, Contacts and Tasks classes.
    /// 
    /// What it does is provide a Window that creates a window event for the respective applications to handle
    /// that  is then passed to the respective notification functions.
    /// </summary>
    public class PimCommand : MessageWindow
    {
        /// <summary>
        /// Message id from RegisterWindowMessage; the same name gives the same id across processes,
        /// so the sender and this window agree on it.
        /// </summary>
        int msg;

        PimEventHandler di;

        [DllImport("coredll.dll")]
        static extern int RegisterWindowMessage(string name);

        public PimCommand(string filename)
        {
            // The name is lowercased first so that callers with different casing share one message
            // id.
            msg = (int)RegisterWindowMessage(filename.ToLower());
        }

        protected override void WndProc(ref Message m)
        {
            if (m.Msg == msg)
            {
                if (di != null)
                {
                    // LParam carries the ItemType and WParam the item id; the text argument is
                    // always empty here.
                    di(this, new PimEventArgs((ItemType)(int)m.LParam, (int)m.WParam, ""));
                }

                // The window handle is returned as the result of a matched message, even when no
                // handler is attached.
                m.Result = this.Hwnd;
            }
            base.WndProc(ref m);
        }

        public event PimEventHandler Select
        {
            // Synchronized add and remove keep concurrent subscribers from losing each other's
            // handlers.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                di += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                di -= value;
            }
        }
    }
}

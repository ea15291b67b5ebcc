using System;

namespace TelsaNex.Win
{
    /// <summary>
    /// A window message as the native skins of this namespace read it; it is the same message
    /// as A.a.N and converts to and from it.
    /// </summary>
    internal struct Message
    {
        public IntPtr HWnd;
        public int Msg;
        public IntPtr WParam;
        public IntPtr LParam;
        public IntPtr Result;

        public static implicit operator Message(A.a.N message)
        {
            Message m = new Message();
            m.HWnd = message.A;
            m.Msg = message.ac;
            m.WParam = message.C;
            m.LParam = message.B;
            m.Result = message.D;
            return m;
        }

        public static implicit operator A.a.N(Message m)
        {
            A.a.N message = new A.a.N();
            message.A = m.HWnd;
            message.ac = m.Msg;
            message.C = m.WParam;
            message.B = m.LParam;
            message.D = m.Result;
            return message;
        }
    }
}

namespace A
{
    /// <summary>
    /// Layout of a drop-down control: GD the whole client area, NG the drop-down button at the
    /// right, LD the text area left of it inside the border. LG is the border width and MG the
    /// button width.
    /// </summary>
    internal sealed class BM
    {
        private DJ bounds;
        private DJ button;
        private DJ text;
        private int border;
        private int buttonWidth;

        public DJ GD => bounds;
        public DJ NG => button;
        public DJ LD => text;
        public int LG { set => border = value; }
        public int MG { set => buttonWidth = value; }

        public void DD(DJ rect)
        {
            this.bounds = rect;
            this.button = new DJ(rect.LB - border - buttonWidth, rect.KB + border, rect.LB - border, rect.MB - border);
            this.text = new DJ(rect.IB + border, rect.KB + border, button.IB, rect.MB - border);
        }

        /// <summary>
        /// RG.C for the button, RG.B for the rest of the control, RG.A outside it.
        /// </summary>
        public RG ED(EJ point)
        {
            if (button.M(point))
            {
                return RG.C;
            }
            if (bounds.M(point))
            {
                return RG.B;
            }
            return RG.A;
        }
    }
}

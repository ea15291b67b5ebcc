/*
 * Splits a window outline into a caption strip and two fixed-size button rectangles, and tests
 * points against them. RG must be set before DD, because DD reads captionHeight once to size the
 * caption. The buttons are placed from that caption and are not moved when RG changes later. ED
 * checks the first button, then the second, and returns WG.A for any other point.
 */
using System.Windows.Forms;

namespace A
{
    /// <summary>
    /// 非客戶區資訊
    /// </summary>
    internal sealed class EO : IF
    {
        private const int ButtonOffset = 8;
        private const int ButtonWidth = 16;
        private const int ButtonHeight = 15;

        private DJ outline;
        private DJ firstButton;
        private DJ secondButton;
        private DJ caption;
        private int captionHeight;

        public EO()
        {
        }

        /// <summary>
        /// 初始化非客戶區
        /// </summary>
        public void DD(DJ outline)
        {
            this.outline = outline;
            // The caption takes outline.IB, KB and LB, and KB + captionHeight as its fourth value;
            // for example, KB 10 with captionHeight 20 gives 30.
            caption = new DJ(outline.IB, outline.KB, outline.LB, outline.KB + this.captionHeight);
            firstButton = new DJ(ButtonWidth, ButtonHeight);
            firstButton.Z(caption);
            firstButton.EB(caption);
            // Both buttons are 16 by 15 and aligned to the caption; the first then moves by
            // +ButtonOffset and the second by -ButtonOffset, so an HB of 100 becomes 108 and 92.
            firstButton.HB += ButtonOffset;
            secondButton = new DJ(ButtonWidth, ButtonHeight);
            secondButton.AB(caption);
            secondButton.EB(caption);
            secondButton.HB -= ButtonOffset;
        }
        int IF.ED(EJ point)
        {
            return (int) ED(point);
        }
        /// <summary>
        /// 取得列舉，表示座標系統的關聯位置
        /// </summary>
        public WG ED(EJ point)
        {
            // The first button is checked first, so it wins wherever the two rectangles overlap.
            if (firstButton.M(point)) return WG.C;
            if (secondButton.M(point)) return WG.B;
            return WG.A;
        }

        /// <summary>
        /// 取得兩個按鈕與標題列的矩形
        /// </summary>
        public DJ[] FD
        {
            get
            {
                // Builds a new array on each read, in the order first button, second button,
                // caption.
                DJ[] result = new DJ[3];
                result[0] = firstButton;
                result[1] = secondButton;
                result[2] = caption;
                return result;
            }
        }

        /// <summary>
        /// 取得非客戶區
        /// </summary>
        public DJ GD
        {
            get
            {
                return this.outline;
            }
        }

        /// <summary>
        /// 取得第一個按鈕的矩形。
        /// </summary>
        public DJ OG { get { return this.firstButton; } }

        /// <summary>
        /// 取得標題列矩形。
        /// </summary>
        public DJ PG { get { return this.caption; } }

        /// <summary>
        /// 取得第二個按鈕的矩形。
        /// </summary>
        public DJ QG { get { return this.secondButton; } }

        /// <summary>
        /// 標題列的高度。
        /// </summary>
        public int RG
        {
            get
            {
                return this.captionHeight;
            }
            set
            {
                this.captionHeight = value;
            }
        }
    }
}

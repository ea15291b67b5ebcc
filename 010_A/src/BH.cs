/*
 * Carries the data a paint or layout handler needs: a QJ canvas, DJ bounds, an optional EJ point
 * and a border style. It also names the target window, given either as a raw handle or as a
 * WinForms Control, and H hides which of the two was supplied. Only the bounds and the point can
 * change after construction.
 */
using System;


using System.Windows.Forms;



namespace A

{
	internal sealed class BH: System.EventArgs

	{

        private QJ m_oCanvas;

        private IntPtr m_hWnd;

        private Control m_oControl;

        private DJ m_oBounds;

        private EJ m_oPoint;

        private BorderStyle m_eBorderStyle;



        internal BH(QJ canvas, IntPtr handle, DJ bounds)

        {

            m_oCanvas = canvas;

            m_hWnd = handle;

            m_oBounds = bounds;

            m_eBorderStyle = BorderStyle.None;

        }



        internal BH(QJ canvas, Control control, DJ bounds)

        {

            m_oCanvas = canvas;

            m_oControl = control;

            m_oBounds = bounds;

            m_eBorderStyle = BorderStyle.None;

        }



        internal BH(QJ canvas, Control control, DJ bounds, BorderStyle borderStyle)

        {

            m_oCanvas = canvas;

            m_oControl = control;

            m_oBounds = bounds;

            m_eBorderStyle = borderStyle;

        }



        internal QJ G

        {

            get

            {

                return m_oCanvas;

            }

        }



        internal IntPtr H

        {

            get

            {

                if (m_oControl != null)

                {

                    // Checking IsHandleCreated first means reading H never makes WinForms create
                    // the control's window, which reading Control.Handle would do; callers get
                    // IntPtr.Zero until the window exists.
                    return !m_oControl.IsHandleCreated ? IntPtr.Zero : m_oControl.Handle;

                }

                else

                {

                    // Reached when no control was given, so the value stored by the handle
                    // constructor is returned as is.
                    return m_hWnd;

                }

            }

        }



        internal DJ I

        {

            get

            {

                return m_oBounds;

            }

            set

            {

                m_oBounds = value;

            }

        }



        internal EJ J

        {

            get

            {

                return m_oPoint;

            }

            set

            {

                m_oPoint = value;

            }

        }



        internal Control K

        {

            get

            {

                return m_oControl;

            }

        }



        internal BorderStyle L

        {

            get

            {

                return m_eBorderStyle;

            }

        }

	}

}

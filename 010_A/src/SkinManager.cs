using System.Collections;
using System.Windows.Forms;
using TelsaNex.AquaSkin;

namespace A
{
    /// <summary>
    /// The skin manager that WindowHookManager calls for each window: it builds the window's skin
    /// through the factories, hands it the loaded skin's painter (GJ), and keeps the skins it made
    /// until their windows go. WindowHookManager maps each of these skins too and disposes them.
    /// </summary>
    internal sealed class SkinManager : U
    {
        private HF painter;

        private TargetControls targets;

        private ArrayList skins;

        public SkinManager(HF painter, TargetControls targets)
        {
            this.painter = painter;
            this.targets = targets;
            this.skins = new ArrayList();
        }

        public K MB(Form A, XG B)
        {
            // Forms are skinned only when the targets name them.
            if ((this.targets & TargetControls.Forms) == 0)
            {
                return null;
            }
            return this.Keep(ControlFactory.CreateFormSkin(A, B));
        }

        public K NB(Control A)
        {
            if ((this.targets & TargetControls.Controls) == 0)
            {
                return null;
            }
            return this.Keep(ControlFactory.CreateControlSkin(A));
        }

        public K OB(nint A, XG B)
        {
            return this.Keep(NativeControlFactory.CreateDialogSkin(A, B));
        }

        public K PB(nint A, string B, XG C)
        {
            return this.Keep(NativeControlFactory.CreateWindowSkin(A, B, C));
        }

        public void QB(K A)
        {
            this.skins.Remove(A);
        }

        public void RB(K A)
        {
            this.skins.Remove(A);
        }

        /// <summary>
        /// The tracked dialog is gone: its skin is let go.
        /// </summary>
        public void SB(nint A)
        {
            for (int i = this.skins.Count - 1; i >= 0; i--)
            {
                if (((K)this.skins[i]).OJ == A)
                {
                    this.skins.RemoveAt(i);
                }
            }
        }

        /// <summary>
        /// A factory's null (an excluded or unknown window) is passed on as it is.
        /// </summary>
        private K Keep(K skin)
        {
            if (skin != null)
            {
                skin.GJ = this.painter;
                this.skins.Add(skin);
            }
            return skin;
        }
    }
}

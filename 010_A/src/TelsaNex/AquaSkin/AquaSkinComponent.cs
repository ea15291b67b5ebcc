using System.ComponentModel;
using TelsaNex.AquaSkin.Licensing;

namespace TelsaNex.AquaSkin;

/// <summary>
/// The component a program puts on its main form to skin its windows. Start checks the licence
/// first; only a licensed start loads the skin and hooks the windows as they are created.
/// </summary>
public sealed class AquaSkinComponent : Component
{
    private FG skin;

    private QJ canvas;

    private HF painter;

    private SkinManager skinManager;

    private WindowHookManager hook;

    public AquaSkinComponent(string skinFile)
    {
        this.SkinFile = skinFile;
        this.TargetControls = TargetControls.FormsAndControls;
    }

    /// <summary>
    /// The skin file (.vssf) that Start loads.
    /// </summary>
    public string SkinFile { get; }

    /// <summary>
    /// The licence the program read from its own resources (AquaSkinLicense.FromResource).
    /// </summary>
    public AquaSkinLicense License { get; set; }

    /// <summary>
    /// Whether the hook skins forms, controls or both.
    /// </summary>
    public TargetControls TargetControls { get; set; }

    /// <summary>
    /// Returns false, having loaded and hooked nothing, when the licence is not valid; a missing
    /// key is an error of the check (LicenseException).
    /// </summary>
    public bool Start()
    {
        X.A(this.GetType(), this, false, this.License?.SavedKey, 0);
        if ((X.b_ & (uint)X.W.D) != (uint)X.W.D)
        {
            return false;
        }
        this.skin = new FG(this.SkinFile);
        this.canvas = new QJ();
        this.painter = new HF(this.skin, this.canvas);
        this.skinManager = new SkinManager(this.painter, this.TargetControls);
        this.hook = new WindowHookManager(this.skinManager);
        this.hook.Start();
        return true;
    }

    protected override void Dispose(bool disposing)
    {
        if (disposing && this.hook != null)
        {
            // The hook's map disposes every skin the manager made.
            this.hook.Dispose();
            this.painter.Dispose();
            this.canvas.Dispose();
            this.skin.Dispose();
            this.hook = null;
        }
        base.Dispose(disposing);
    }
}

/*
 * Holds one named set of drawing and style settings and fills in values the caller left unset.
 * Most members are plain get/set properties over private fields. The FJ and RJ properties dispose
 * the value they replace, and UE disposes whatever is still held, so the instance owns those
 * objects once they are assigned. After the caller fills in properties and sets BF, a call to VE
 * settles the background type, fills in defaults for image layout, sizing and image count, adjusts
 * the text shadow, and updates two flag/state pairs through WE. XE and YE build GJ objects from
 * option25 and option26 on first use and rebuild them when TI.U returns true for the option and
 * the cached object's G.
 */
using System;
using System.Drawing;
using TelsaNex.Drawing;
using TelsaNex.VisualStyles;

namespace A
{

 internal sealed class CO : IDisposable
 {
  internal const int A = 6, B = 2, C = 1;

  /// <summary>
  /// Built and owned by XE, which replaces it when TI.U returns true for option25 and its G; UE
  /// disposes it.
  /// </summary>
  private GJ primaryCache;
  private GJ secondaryCache;
  /// <summary>
  /// UE clears this reference but never disposes it, so this instance does not own its parent.
  /// </summary>
  private CO parent;

  private String name;
  /// <summary>
  /// active gates VE and is set through BF; disposed turns a second UE(true) into a no-op.
  /// </summary>
  private bool active, disposed;

  /// <summary>
  /// WE writes imageFlag and altImageFlag during VE; the other flags are only stored and exposed
  /// through properties.
  /// </summary>
  private bool imageFlag, boolValue2, boolValue3, boolValue4, boolValue5, altImageFlag, boolValue7,
               boolValue8, boolValue9, boolValue10, boolValue11, boolValue12, boolValue13;
   /// <summary>
   /// VE forces imageCount from 0 to 1 for image backgrounds and reads intValue3; the rest are
   /// plain storage. The properties are not in field order: GG, HG and IG expose intValue25 to
   /// intValue27.
   /// </summary>
   private int imageCount, intValue2, intValue3, intValue4, intValue5, intValue6, intValue7, intValue8,
               intValue9, intValue10, intValue11, intValue12, intValue13, intValue14,
               intValue15, intValue16, intValue17, intValue18, intValue19, intValue20, intValue21,
               intValue22, intValue23, intValue24, intValue25, intValue26, intValue27;
  private FJ disposableValue1, disposableValue2;
  /// <summary>
  /// Each setter disposes the previous value, and UE disposes all eight.
  /// </summary>
  private RJ imageFile, glyphImageFile, image1, image2, image3, image4, image5, image6;
  private String stringValue1, stringValue2, stringValue3, stringValue4, stringValue5,
                 stringValue6, stringValue7, stringValue8, stringValue9;
  private EJ settingValue1, settingValue2, settingValue3;
  private Size size1, size2, size3, size4, size5, size6, size7;
  private Margins margins1, margins2, margins3;

  /// <summary>
  /// The constructor sets all 28 to TI.N. VE, XE and YE read option2, option3, option4, option19,
  /// option25 and option26, and WE rewrites option10 and option21.
  /// </summary>
  private TI option1, option2, option3, option4, option5, option6, option7, option8, option9,
             option10, option11, option12, option13, option14, option15, option16, option17,
             option18, option19, option20, option21, option22, option23, option24, option25,
             option26, option27, option28;

  /// <summary>
  /// Every style enum starts Undefined so VE can tell what the caller left unset. VE changes only
  /// backgroundType, imageLayout, sizingType and textShadowType.
  /// </summary>
  private TelsaNex.VisualStyles.BkgrdType backgroundType = TelsaNex.VisualStyles.BkgrdType.Undefined;
  private TelsaNex.VisualStyles.BorderType borderType = TelsaNex.VisualStyles.BorderType.Undefined;
  private TelsaNex.VisualStyles.FillType fillType = TelsaNex.VisualStyles.FillType.Undefined;
  private TelsaNex.VisualStyles.SizingType sizingType = TelsaNex.VisualStyles.SizingType.Undefined;
  private TelsaNex.VisualStyles.HorzAlign horizontalAlign = TelsaNex.VisualStyles.HorzAlign.Undefined;
  private TelsaNex.VisualStyles.ContentAlign contentAlign = TelsaNex.VisualStyles.ContentAlign.Undefined;
  private TelsaNex.VisualStyles.VertAlign verticalAlign = TelsaNex.VisualStyles.VertAlign.Undefined;
  private TelsaNex.VisualStyles.OffsetType offsetType = TelsaNex.VisualStyles.OffsetType.Undefined;
  private TelsaNex.VisualStyles.IconEffect iconEffect = TelsaNex.VisualStyles.IconEffect.Undefined;
  private TelsaNex.VisualStyles.TextShadowType textShadowType = TelsaNex.VisualStyles.TextShadowType.Undefined;
  private TelsaNex.VisualStyles.ImageLayout imageLayout = TelsaNex.VisualStyles.ImageLayout.Undefined;
  private TelsaNex.VisualStyles.GlyphType glyphType = TelsaNex.VisualStyles.GlyphType.Undefined;
  private TelsaNex.VisualStyles.ImageSelectType imageSelectType = TelsaNex.VisualStyles.ImageSelectType.Undefined;
  private TelsaNex.VisualStyles.GlyphFontSizingType glyphFontSizingType = TelsaNex.VisualStyles.GlyphFontSizingType.Undefined;
  private TelsaNex.VisualStyles.TrueSizeScalingType trueSizeScalingType = TelsaNex.VisualStyles.TrueSizeScalingType.Undefined;

  /// <summary>
  /// Sets only the name and the option fields; sizes, margins, strings, counts and images keep
  /// their defaults until set through properties.
  /// </summary>
  public CO(String name)
  {
   this.name = name;
   // The chained assignment gives every one of the 28 option fields TI.N; the order within the
   // chain has no effect.
   this.option1 = this.option2 = this.option3 = this.option4 = this.option5 = this.option6 =
    this.option7 = this.option8 = this.option9 = this.option10 = this.option11 = this.option12 = this.option13 =
     this.option14 = this.option15 = this.option16 = this.option17 = this.option18 = this.option19 = this.option20 =
      this.option21 = this.option22 = this.option23 = this.option24 = this.option25 = this.option26 = this.option28 = this.option27 = TI.N;
  }

  /// <summary>
  /// Runs the cleanup in UE with disposing true, then tells the runtime the finalizer need not run.
  /// </summary>
  public void Dispose()
  {
   this.UE(true);
   GC.SuppressFinalize(this);
  }

  /// <summary>
  /// Does work only when disposing is true. With false, as from the finalizer, it returns without
  /// touching any field. After the first full run, the disposed flag makes later calls no-ops.
  /// </summary>
  internal void UE(bool disposing)
  {
   if(disposing && !this.disposed)
   {
    // Each owned object is disposed only if present: first the two caches, then the image fields,
    // then the two FJ values.
    if(this.primaryCache != null) this.primaryCache.Dispose();
    if(this.secondaryCache != null) this.secondaryCache.Dispose();
    if(imageFile != null) imageFile.Dispose();
    if(glyphImageFile != null) glyphImageFile.Dispose();
    if(image1 != null) image1.Dispose();
    if(image2 != null) image2.Dispose();
    if(image3 != null) image3.Dispose();
    if(image4 != null) image4.Dispose();
    if(image6 != null) image6.Dispose();
    if(image5 != null) image5.Dispose();
    if(disposableValue2 != null) disposableValue2.Dispose();
    if(disposableValue1 != null) disposableValue1.Dispose();

    // Nulling the fields keeps the getters from handing out disposed objects. If XE or YE is
    // called after this, it builds a new cache because the field is null.
    this.parent = null;
    disposableValue2 = null; disposableValue1 = null;
    imageFile = null; glyphImageFile = null; image1 = null; image2 = null; image3 = null;
    image4 = null; image6 = null; image5 = null;
    this.primaryCache = null; this.secondaryCache = null;
    this.disposed = true;
   }
  }

  /// <summary>
  /// Calls UE(false), which does nothing, so an undisposed instance releases nothing at
  /// finalization.
  /// </summary>
  ~CO()
  {
   this.UE(false);
  }

  /// <summary>
  /// Returns the same name that AF exposes, which is null if the constructor received null.
  /// </summary>
  public override String ToString()
  {
   return this.name;
  }

  /// <summary>
  /// Does nothing unless BF is true. Each call clears boolValue3 (EF), resolves the background
  /// type, applies image defaults, adjusts the text shadow, then runs the two WE updates. Later
  /// steps read the background type chosen earlier in the same call.
  /// </summary>
  internal void VE()
  {
   if(!this.active) return;
   this.boolValue3 = false;
   // Runs as one chain. An Undefined type with imageFile present becomes ImageFile. ImageFile with
   // neither imageFile nor glyphImageFile reverts to Undefined. BorderFill becomes ImageFile only
   // when option2.X is true, RF (intValue3) is 0 and imageFile is present.
   if(backgroundType == TelsaNex.VisualStyles.BkgrdType.Undefined)
   {
    if(imageFile != null) backgroundType = TelsaNex.VisualStyles.BkgrdType.ImageFile;
   } else if(backgroundType == TelsaNex.VisualStyles.BkgrdType.ImageFile) {
    if(imageFile == null && glyphImageFile == null) backgroundType = TelsaNex.VisualStyles.BkgrdType.Undefined;
   } else if(backgroundType == TelsaNex.VisualStyles.BkgrdType.BorderFill &&
             this.option2.X && this.intValue3 == 0 && imageFile != null)
   {
    backgroundType = TelsaNex.VisualStyles.BkgrdType.ImageFile;
   }
   // Runs after the chain, so a type just reverted to Undefined can become BorderFill in the same
   // call. Example: ImageFile with no images and option3.X false goes to Undefined, then to
   // BorderFill. If option2, option3 and option4 all have X true, it stays Undefined.
   if(backgroundType == TelsaNex.VisualStyles.BkgrdType.Undefined &&
      (this.option4.X == false || this.option2.X == false || this.option3.X == false))
   {
    backgroundType = TelsaNex.VisualStyles.BkgrdType.BorderFill;
   }
   // Defaults apply only to unset values. An explicit layout, sizing or imageCount is kept,
   // including a negative count, since only 0 is replaced.
   if(backgroundType == TelsaNex.VisualStyles.BkgrdType.ImageFile)
   {
    if(this.imageLayout == TelsaNex.VisualStyles.ImageLayout.Undefined)
     this.imageLayout = TelsaNex.VisualStyles.ImageLayout.Horizontal;
    if(this.sizingType == TelsaNex.VisualStyles.SizingType.Undefined)
     this.sizingType = TelsaNex.VisualStyles.SizingType.Stretch;
    if(imageCount == 0) imageCount = 1;
   }
   if(this.option19.X == false && settingValue2.I == false && this.textShadowType != TelsaNex.VisualStyles.TextShadowType.None)
    this.textShadowType = TelsaNex.VisualStyles.TextShadowType.Single;
   // For the primary pair, imageFile is used first. glyphImageFile is used only while glyphType is
   // Undefined. With neither, imageFlag and option10 are left as they were.
   if(imageFile != null)
   {
    WE(imageFile, ref this.imageFlag, ref option10);
   } else if(glyphImageFile != null && this.glyphType == TelsaNex.VisualStyles.GlyphType.Undefined) {
    WE(glyphImageFile, ref this.imageFlag, ref option10);
   }
   // The secondary pair takes the first image present, in the order image6, image1, image2,
   // image3, image4, glyphImageFile. Only that image is passed to WE. If none is present,
   // altImageFlag and option21 stay unchanged.
   if(image6 != null)
   {
    WE(image6, ref altImageFlag, ref this.option21);
   } else if(image1 != null)
   {
    WE(image1, ref altImageFlag, ref this.option21);
   } else if(image2 != null)
   {
    WE(image2, ref altImageFlag, ref this.option21);
   } else if(image3 != null)
   {
    WE(image3, ref altImageFlag, ref this.option21);
   } else if(image4 != null)
   {
    WE(image4, ref altImageFlag, ref this.option21);
   } else if(glyphImageFile != null)
   {
    WE(glyphImageFile, ref altImageFlag, ref this.option21);
   }
  }

  /// <summary>
  /// Updates one flag/state pair from an image. If image.AB is true, flag becomes true, state
  /// becomes TI.N, and the method returns. Otherwise, if flag is already true, state becomes TI.R
  /// only when state.X is true; if flag is false and image.Z is true, flag becomes true and state
  /// TI.R. WE never sets flag back to false. Example: flag false, AB false, Z true gives flag true
  /// and state TI.R; a later call with AB true resets state to TI.N.
  /// </summary>
  private void WE(RJ image, ref bool flag, ref TI state)
  {
   if(image.AB)
   {
    flag = true;
    state = TI.N;
    return;
   }
   if(flag)
   {
    if(state.X) state = TI.R;
   } else if(image.Z)
   {
    flag = true;
    state = TI.R;
   }
  }

  /// <summary>
  /// Returns null while option25.X is true, leaving any existing cache in place. Otherwise it
  /// builds primaryCache on first use and rebuilds it when TI.U(option25, primaryCache.G) is true.
  /// The returned object stays owned here: a later XE call or UE may dispose it, so callers should
  /// not dispose it or keep it across option changes.
  /// </summary>
  public GJ XE()
  {
   if(option25.X) return null;
   if(this.primaryCache == null)
   {
    this.primaryCache = new GJ(option25);
   } else if(TI.U(option25, this.primaryCache.G))
   {
    // The old GJ is disposed before the field is reassigned, so it is released rather than
    // dropped.
    this.primaryCache.Dispose();
    this.primaryCache = new GJ(option25);
   }
   return this.primaryCache;
  }

  /// <summary>
  /// Same pattern as XE, over option26 and secondaryCache. The two caches are independent, so
  /// either can be null while the other is built.
  /// </summary>
  public GJ YE()
  {
   if(option26.X) return null;
   if(this.secondaryCache == null)
   {
    this.secondaryCache = new GJ(option26);
   } else if(TI.U(option26, this.secondaryCache.G))
   {
    this.secondaryCache.Dispose();
    this.secondaryCache = new GJ(option26);
   }
   return this.secondaryCache;
  }

  /// <summary>
  /// Not owned: UE sets this to null without disposing it.
  /// </summary>
  internal CO ZE
  {
   get
   {
    return this.parent;
   }
   set
   {
    this.parent = value;
   }
  }

  /// <summary>
  /// ToString returns this same value, so changing it changes how the instance prints.
  /// </summary>
  public String AF
  {
   get
   {
    return this.name;
   }
   set
   {
    this.name = value;
   }
  }

  /// <summary>
  /// Must be true before VE does anything.
  /// </summary>
  public bool BF
  {
   get
   {
    return this.active;
   }
   set
   {
    this.active = value;
   }
  }

  /// <summary>
  /// VE, through WE, may set this to true; only this setter sets it back to false.
  /// </summary>
  public bool CF
  {
   get
   {
    return this.imageFlag;
   }
   set
   {
    this.imageFlag = value;
   }
  }

  public bool DF
  {
   get
   {
    return this.boolValue2;
   }
   set
   {
    this.boolValue2 = value;
   }
  }

  /// <summary>
  /// Cleared by every VE call that gets past the BF check.
  /// </summary>
  public bool EF
  {
   get
   {
    return this.boolValue3;
   }
   set
   {
    this.boolValue3 = value;
   }
  }

  public bool FF
  {
   get
   {
    return this.boolValue4;
   }
   set
   {
    this.boolValue4 = value;
   }
  }

  public bool GF
  {
   get
   {
    return this.boolValue5;
   }
   set
   {
    this.boolValue5 = value;
   }
  }

  /// <summary>
  /// Flag of the secondary WE pair, used together with option21 (UI); only this setter sets it back
  /// to false.
  /// </summary>
  public bool HF
  {
   get
   {
    return this.altImageFlag;
   }
   set
   {
    this.altImageFlag = value;
   }
  }

  public bool IF
  {
   get
   {
    return boolValue7;
   }
   set
   {
    boolValue7= value;
   }
  }

  public bool JF
  {
   get
   {
    return this.boolValue8;
   }
   set
   {
    this.boolValue8 = value;
   }
  }

  public bool KF
  {
   get
   {
    return this.boolValue9;
   }
   set
   {
    this.boolValue9 = value;
   }
  }

  public bool LF
  {
   get
   {
    return this.boolValue10;
   }
   set
   {
    this.boolValue10 = value;
   }
  }

  public bool MF
  {
   get
   {
    return this.boolValue11;
   }
   set
   {
    this.boolValue11 = value;
   }
  }

  public bool NF
  {
   get
   {
    return this.boolValue12;
   }
   set
   {
    this.boolValue12 = value;
   }
  }

  public bool OF
  {
   get
   {
    return this.boolValue13;
   }
   set
   {
    this.boolValue13 = value;
   }
  }

  /// <summary>
  /// VE raises 0 to 1 when the background resolves to ImageFile.
  /// </summary>
  public int PF
  {
   get
   {
    return imageCount;
   }
   set
   {
    imageCount = value;
   }
  }

  public int QF
  {
   get
   {
    return this.intValue2;
   }
   set
   {
    this.intValue2 = value;
   }
  }

  /// <summary>
  /// VE reads this: a BorderFill background switches to ImageFile only while it is 0.
  /// </summary>
  public int RF
  {
   get
   {
    return this.intValue3;
   }
   set
   {
    this.intValue3 = value;
   }
  }

  public int SF
  {
   get
   {
    return this.intValue4;
   }
   set
   {
    this.intValue4 = value;
   }
  }

  public int TF
  {
   get
   {
    return this.intValue5;
   }
   set
   {
    this.intValue5 = value;
   }
  }

  public int UF
  {
   get
   {
    return this.intValue6;
   }
   set
   {
    this.intValue6 = value;
   }
  }

  public int VF
  {
   get
   {
    return this.intValue7;
   }
   set
   {
    this.intValue7 = value;
   }
  }

  public int WF
  {
   get
   {
    return this.intValue8;
   }
   set
   {
    this.intValue8 = value;
   }
  }

  public int XF
  {
   get
   {
    return this.intValue9;
   }
   set
   {
    this.intValue9 = value;
   }
  }

  public int YF
  {
   get
   {
    return this.intValue10;
   }
   set
   {
    this.intValue10 = value;
   }
  }

  public int ZF
  {
   get
   {
    return this.intValue11;
   }
   set
   {
    this.intValue11 = value;
   }
  }

  public int AG
  {
   get
   {
    return this.intValue12;
   }
   set
   {
    this.intValue12 = value;
   }
  }

  public int BG
  {
   get
   {
    return this.intValue13;
   }
   set
   {
    this.intValue13 = value;
   }
  }

  public int CG
  {
   get
   {
    return this.intValue14;
   }
   set
   {
    this.intValue14 = value;
   }
  }

  public int DG
  {
   get
   {
    return this.intValue15;
   }
   set
   {
    this.intValue15 = value;
   }
  }

  public int EG
  {
   get
   {
    return this.intValue16;
   }
   set
   {
    this.intValue16 = value;
   }
  }

  public int FG
  {
   get
   {
    return intValue17;
   }
   set
   {
    intValue17 = value;
   }
  }

  /// <summary>
  /// Reads intValue25, not intValue18; JG through PG expose intValue18 to intValue24.
  /// </summary>
  public int GG
  {
   get
   {
    return intValue25;
   }
   set
   {
    intValue25 = value;
   }
  }

  public int HG
  {
   get
   {
    return intValue26;
   }
   set
   {
    intValue26 = value;
   }
  }

  public int IG
  {
   get
   {
    return intValue27;
   }
   set
   {
    intValue27 = value;
   }
  }

  public int JG
  {
   get
   {
    return this.intValue18;
   }
   set
   {
    this.intValue18 = value;
   }
  }

  public int KG
  {
   get
   {
    return this.intValue19;
   }
   set
   {
    this.intValue19 = value;
   }
  }

  public int LG
  {
   get
   {
    return this.intValue20;
   }
   set
   {
    this.intValue20 = value;
   }
  }

  public int MG
  {
   get
   {
    return this.intValue21;
   }
   set
   {
    this.intValue21 = value;
   }
  }

  public int NG
  {
   get
   {
    return intValue22;
   }
   set
   {
    intValue22 = value;
   }
  }

  public int OG
  {
   get
   {
    return intValue23;
   }
   set
   {
    intValue23 = value;
   }
  }

  public int PG
  {
   get
   {
    return intValue24;
   }
   set
   {
    intValue24 = value;
   }
  }

  /// <summary>
  /// The setter disposes the current value first, so a replaced instance must not be used again.
  /// Assigning the instance already held disposes it and then stores it.
  /// </summary>
  public FJ QG
  {
   get
   {
    return disposableValue1;
   }
   set
   {
    if(disposableValue1 != null) disposableValue1.Dispose();
    disposableValue1 = value;
   }
  }

  public FJ RG
  {
   get
   {
    return disposableValue2;
   }
   set
   {
    if(disposableValue2 != null) disposableValue2.Dispose();
    disposableValue2 = value;
   }
  }

  /// <summary>
  /// Affects VE: when present, it turns an Undefined background into ImageFile and becomes the
  /// primary WE image. The setter disposes the old value.
  /// </summary>
  public RJ SG
  {
   get
   {
    return imageFile;
   }
   set
   {
    if(imageFile != null) imageFile.Dispose();
    imageFile = value;
   }
  }

  /// <summary>
  /// VE uses this as the primary WE image only when SG is null and glyphType is Undefined, and as
  /// the last fallback for the secondary pair.
  /// </summary>
  public RJ TG
  {
   get
   {
    return glyphImageFile;
   }
   set
   {
    if(glyphImageFile != null) glyphImageFile.Dispose();
    glyphImageFile = value;
   }
  }

  public RJ UG
  {
   get
   {
    return image1;
   }
   set
   {
    if(image1 != null) image1.Dispose();
    image1 = value;
   }
  }

  public RJ VG
  {
   get
   {
    return image2;
   }
   set
   {
    if(image2 != null) image2.Dispose();
    image2 = value;
   }
  }

  public RJ WG
  {
   get
   {
    return image3;
   }
   set
   {
    if(image3 != null) image3.Dispose();
    image3 = value;
   }
  }

  public RJ XG
  {
   get
   {
    return image4;
   }
   set
   {
    if(image4 != null) image4.Dispose();
    image4 = value;
   }
  }

  public RJ YG
  {
   get
   {
    return image5;
   }
   set
   {
    if(image5 != null) image5.Dispose();
    image5 = value;
   }
  }

  /// <summary>
  /// Checked first for the secondary WE pair, ahead of UG.
  /// </summary>
  public RJ ZG
  {
   get
   {
    return image6;
   }
   set
   {
    if(image6 != null) image6.Dispose();
    image6 = value;
   }
  }

  public String AH
  {
   get
   {
    return stringValue2;
   }
   set
   {
    stringValue2 = value;
   }
  }

  public String BH
  {
   get
   {
    return stringValue3;
   }
   set
   {
    stringValue3 = value;
   }
  }

  public String CH
  {
   get
   {
    return stringValue4;
   }
   set
   {
    stringValue4 = value;
   }
  }

  public String DH
  {
   get
   {
    return stringValue5;
   }
   set
   {
    stringValue5 = value;
   }
  }

  public String EH
  {
   get
   {
    return stringValue6;
   }
   set
   {
    stringValue6 = value;
   }
  }

  public String FH
  {
   get
   {
    return stringValue7;
   }
   set
   {
    stringValue7 = value;
   }
  }

  public String GH
  {
   get
   {
    return stringValue8;
   }
   set
   {
    stringValue8 = value;
   }
  }

  public String HH
  {
   get
   {
    return stringValue9;
   }
   set
   {
    stringValue9 = value;
   }
  }

  /// <summary>
  /// Exposes stringValue1; AH through HH map to stringValue2 through stringValue9.
  /// </summary>
  public String IH
  {
   get
   {
    return stringValue1;
   }
   set
   {
    stringValue1 = value;
   }
  }

  public EJ JH
  {
   get
   {
    return settingValue1;
   }
   set
   {
    settingValue1 = value;
   }
  }

  /// <summary>
  /// Exposes settingValue3; LH below exposes settingValue2, the one VE reads.
  /// </summary>
  public EJ KH
  {
   get
   {
    return settingValue3;
   }
   set
   {
    settingValue3 = value;
   }
  }

  public EJ LH
  {
   get
   {
    return settingValue2;
   }
   set
   {
    settingValue2 = value;
   }
  }

  public Size MH
  {
   get
   {
    return size1;
   }
   set
   {
    size1 = value;
   }
  }

  public Size NH
  {
   get
   {
    return size2;
   }
   set
   {
    size2 = value;
   }
  }

  public Size OH
  {
   get
   {
    return size3;
   }
   set
   {
    size3 = value;
   }
  }

  public Size PH
  {
   get
   {
    return size4;
   }
   set
   {
    size4 = value;
   }
  }

  public Size QH
  {
   get
   {
    return size5;
   }
   set
   {
    size5 = value;
   }
  }

  public Size RH
  {
   get
   {
    return size6;
   }
   set
   {
    size6 = value;
   }
  }

  public Size SH
  {
   get
   {
    return size7;
   }
   set
   {
    size7 = value;
   }
  }

  public Margins TH
  {
   get
   {
    return margins1;
   }
   set
   {
    margins1 = value;
   }
  }

  public Margins UH
  {
   get
   {
    return margins2;
   }
   set
   {
    margins2 = value;
   }
  }

  public Margins VH
  {
   get
   {
    return this.margins3;
   }
   set
   {
    this.margins3 = value;
   }
  }

  public TI WH
  {
   get
   {
    return this.option1;
   }
   set
   {
    this.option1 = value;
   }
  }

  /// <summary>
  /// VE tests this option's X in both background steps.
  /// </summary>
  public TI XH
  {
   get
   {
    return this.option2;
   }
   set
   {
    this.option2 = value;
   }
  }

  public TI YH
  {
   get
   {
    return this.option3;
   }
   set
   {
    this.option3 = value;
   }
  }

  /// <summary>
  /// Together with option2 and option3, decides whether VE turns an Undefined background into
  /// BorderFill; any one of the three with X false is enough.
  /// </summary>
  public TI ZH
  {
   get
   {
    return this.option4;
   }
   set
   {
    this.option4 = value;
   }
  }

  public TI AI
  {
   get
   {
    return this.option28;
   }
   set
   {
    this.option28 = value;
   }
  }

  /// <summary>
  /// Changing this can make the next XE call rebuild its cache or return null.
  /// </summary>
  public TI BI
  {
   get
   {
    return this.option25;
   }
   set
   {
    this.option25 = value;
   }
  }

  /// <summary>
  /// Controls YE the same way BI controls XE.
  /// </summary>
  public TI CI
  {
   get
   {
    return this.option26;
   }
   set
   {
    this.option26 = value;
   }
  }

  public TI DI
  {
   get
   {
    return this.option27;
   }
   set
   {
    this.option27 = value;
   }
  }

  public TI EI
  {
   get
   {
    return this.option5;
   }
   set
   {
    this.option5 = value;
   }
  }

  public TI FI
  {
   get
   {
    return this.option6;
   }
   set
   {
    this.option6 = value;
   }
  }

  public TI GI
  {
   get
   {
    return this.option7;
   }
   set
   {
    this.option7 = value;
   }
  }

  public TI HI
  {
   get
   {
    return this.option8;
   }
   set
   {
    this.option8 = value;
   }
  }

  public TI II
  {
   get
   {
    return this.option9;
   }
   set
   {
    this.option9 = value;
   }
  }

  /// <summary>
  /// State of the primary WE pair; VE may overwrite a value set here.
  /// </summary>
  public TI JI
  {
   get
   {
    return option10;
   }
   set
   {
    option10 = value;
   }
  }

  public TI KI
  {
   get
   {
    return this.option11;
   }
   set
   {
    this.option11 = value;
   }
  }

  public TI LI
  {
   get
   {
    return this.option12;
   }
   set
   {
    this.option12 = value;
   }
  }

  public TI MI
  {
   get
   {
    return this.option13;
   }
   set
   {
    this.option13 = value;
   }
  }

  public TI NI
  {
   get
   {
    return this.option14;
   }
   set
   {
    this.option14 = value;
   }
  }

  public TI OI
  {
   get
   {
    return this.option15;
   }
   set
   {
    this.option15 = value;
   }
  }

  public TI PI
  {
   get
   {
    return this.option16;
   }
   set
   {
    this.option16 = value;
   }
  }

  public TI QI
  {
   get
   {
    return this.option17;
   }
   set
   {
    this.option17 = value;
   }
  }

  public TI RI
  {
   get
   {
    return this.option18;
   }
   set
   {
    this.option18 = value;
   }
  }

  public TI SI
  {
   get
   {
    return this.option19;
   }
   set
   {
    this.option19 = value;
   }
  }

  public TI TI
  {
   get
   {
    return this.option20;
   }
   set
   {
    this.option20 = value;
   }
  }

  /// <summary>
  /// State of the secondary WE pair; VE may overwrite a value set here.
  /// </summary>
  public TI UI
  {
   get
   {
    return this.option21;
   }
   set
   {
    this.option21 = value;
   }
  }

  public TI VI
  {
   get
   {
    return this.option22;
   }
   set
   {
    this.option22 = value;
   }
  }

  public TI WI
  {
   get
   {
    return this.option23;
   }
   set
   {
    this.option23 = value;
   }
  }

  public TI XI
  {
   get
   {
    return this.option24;
   }
   set
   {
    this.option24 = value;
   }
  }

  /// <summary>
  /// VE may overwrite a value set here, depending on which images and options are present.
  /// </summary>
  public TelsaNex.VisualStyles.BkgrdType YI
  {
   get
   {
    return backgroundType;
   }
   set
   {
    backgroundType = value;
   }
  }

  public TelsaNex.VisualStyles.BorderType ZI
  {
   get
   {
    return borderType;
   }
   set
   {
    borderType = value;
   }
  }

  public TelsaNex.VisualStyles.FillType AJ
  {
   get
   {
    return this.fillType;
   }
   set
   {
    this.fillType = value;
   }
  }

  /// <summary>
  /// VE fills this with Stretch for image backgrounds if it is still Undefined.
  /// </summary>
  public TelsaNex.VisualStyles.SizingType BJ
  {
   get
   {
    return this.sizingType;
   }
   set
   {
    this.sizingType = value;
   }
  }

  public TelsaNex.VisualStyles.HorzAlign CJ
  {
   get
   {
    return this.horizontalAlign;
   }
   set
   {
    this.horizontalAlign = value;
   }
  }

  public TelsaNex.VisualStyles.ContentAlign DJ
  {
   get
   {
    return this.contentAlign;
   }
   set
   {
    this.contentAlign = value;
   }
  }

  public TelsaNex.VisualStyles.VertAlign EJ
  {
   get
   {
    return this.verticalAlign;
   }
   set
   {
    this.verticalAlign = value;
   }
  }

  public TelsaNex.VisualStyles.OffsetType FJ
  {
   get
   {
    return this.offsetType;
   }
   set
   {
    this.offsetType = value;
   }
  }

  public TelsaNex.VisualStyles.IconEffect GJ
  {
   get
   {
    return this.iconEffect;
   }
   set
   {
    this.iconEffect = value;
   }
  }

  /// <summary>
  /// VE keeps None but may turn any other value into Single.
  /// </summary>
  public TelsaNex.VisualStyles.TextShadowType HJ
  {
   get
   {
    return this.textShadowType;
   }
   set
   {
    this.textShadowType = value;
   }
  }

  /// <summary>
  /// VE fills this with Horizontal for image backgrounds if it is still Undefined.
  /// </summary>
  public TelsaNex.VisualStyles.ImageLayout IJ
  {
   get
   {
    return this.imageLayout;
   }
   set
   {
    this.imageLayout = value;
   }
  }

  /// <summary>
  /// While this is Undefined, VE lets TG serve as the primary WE image when SG is null.
  /// </summary>
  public TelsaNex.VisualStyles.GlyphType JJ
  {
   get
   {
    return this.glyphType;
   }
   set
   {
    this.glyphType = value;
   }
  }

  public TelsaNex.VisualStyles.ImageSelectType KJ
  {
   get
   {
    return this.imageSelectType;
   }
   set
   {
    this.imageSelectType = value;
   }
  }

  public TelsaNex.VisualStyles.GlyphFontSizingType LJ
  {
   get
   {
    return this.glyphFontSizingType;
   }
   set
   {
    this.glyphFontSizingType = value;
   }
  }

  public TelsaNex.VisualStyles.TrueSizeScalingType MJ
  {
   get
   {
    return this.trueSizeScalingType;
   }
   set
   {
    this.trueSizeScalingType = value;
   }
  }

 }

}

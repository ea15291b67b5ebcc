/*
 * Lets a skin's colors and images be re-tinted by hue, saturation and brightness, with the option
 * to undo the change or save it. SkinColorizer builds a case-insensitive table of ControlState
 * objects: one PaletteState for the skin palette, plus one ElementState for each colorizable
 * element. Each state records a baseline of its target's colors and cloned bitmaps when it is
 * built. Apply passes that baseline, not the current result, as the source to ColorShifter and
 * writes the output into the live skin objects. Revert copies the baseline back, and Capture takes
 * a new baseline. The expected order is to set options and values, call Apply, then call Save to
 * write modified states into a SkinDocument and image files; Dispose comes last.
 */
namespace TelsaNex.VisualStyles.Designer
{
	using TelsaNex.VisualStyles;
	using System;
	using System.Collections;
	using System.ComponentModel;
	using System.IO;
	using System.Runtime.CompilerServices;

	/// <summary>
	/// Owns the state table and a flat array of the same state objects; every batch method loops
	/// over the array by index and forwards to each state.
	/// </summary>
	internal sealed class SkinColorizer : IDisposable
	{
		/// <summary>
		/// Keyed by palette key (from SkinStrings) or element name, compared case-insensitively;
		/// null after Dispose.
		/// </summary>
		private ControlStateCollection states;
		/// <summary>
		/// Filled once in the constructor from states.Values, so its order is the Hashtable's
		/// enumeration order, not insertion order, and later additions to states do not appear
		/// here.
		/// </summary>
		private ControlState[] items;
		private Skin skin;
		private bool disposed;

		/// <summary>
		/// skin is assigned before CreateStates runs because CreateStates reads this.skin rather
		/// than its own parameter; swapping these two lines would throw a NullReferenceException.
		/// </summary>
		public SkinColorizer(Skin skin)
		{
			this.skin = skin;
			this.states = this.CreateStates(skin);
			this.items = new ControlState[this.states.Count];
			this.states.Values.CopyTo(this.items, 0);
		}

		public void Dispose()
		{
			this.Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Disposing the collection disposes every state, which frees their bitmap clones; items
		/// holds the same references, so it is only cleared, not disposed again. A second call, or
		/// a call with false, does nothing.
		/// </summary>
		internal void Dispose(bool disposing)
		{
			if (disposing && !this.disposed)
			{
				if (this.states != null)
				{
					this.states.Dispose(true);
				}
				if (this.items != null)
				{
					Array.Clear(this.items, 0, this.items.Length);
				}
				this.skin = null;
				this.states = null;
				this.items = null;
				this.disposed = true;
			}
		}

		/// <summary>
		/// Returns true if at least one state had pending changes. Selection is not checked, so a
		/// modified state that is no longer selected is still written. Each state clears its
		/// modified flags while saving, so a second Save with no Apply in between returns false.
		/// </summary>
		public bool Save(SkinDocument document, string folder)
		{
			bool saved = false;
			for (int i = 0; i < this.states.Count; i++)
			{
				ControlState state = this.items[i];
				if (state.IsModified)
				{
					saved = true;
					state.Save(document, folder);
				}
			}
			return saved;
		}

		/// <summary>
		/// Only selected states are forwarded; each state still checks its own lock and skips the
		/// work when hue, saturation and brightness are all zero.
		/// </summary>
		public void Apply()
		{
			for (int i = 0; i < this.states.Count; i++)
			{
				ControlState state = this.items[i];
				if (state.Selected)
				{
					state.Apply();
				}
			}
		}

		/// <summary>
		/// With all set to true, every state is reverted whatever its selection; an ElementState
		/// that is locked still returns without changing anything.
		/// </summary>
		public void Revert(bool all)
		{
			for (int i = 0; i < this.states.Count; i++)
			{
				ControlState state = this.items[i];
				if (state.Selected || all)
				{
					state.Revert();
				}
			}
		}

		/// <summary>
		/// Only sets the flag on every state; it neither applies nor reverts.
		/// </summary>
		public void SetLocked(bool locked)
		{
			for (int i = 0; i < this.states.Count; i++)
			{
				ControlState state = this.items[i];
				state.Locked = locked;
			}
		}

		/// <summary>
		/// Turning a category off on an unlocked ElementState reverts that category at once through
		/// the property setter. The Apply that follows then reapplies the current values for
		/// selected states. PaletteState ignores the image and glyph flags.
		/// </summary>
		public void SetOptions(bool changeImages, bool changeGlyphs, bool changeColors, bool preserveGrays)
		{
			for (int i = 0; i < this.states.Count; i++)
			{
				ControlState state = this.items[i];
				state.ChangeColors = changeColors;
				state.ChangeImages = changeImages;
				state.ChangeGlyphs = changeGlyphs;
				state.PreserveGrays = preserveGrays;
				state.Apply();
			}
		}

		/// <summary>
		/// Colorize = false selects shift mode in ColorShifter. The values are stored on every
		/// state, including unselected ones, so selecting a state later and calling Apply uses
		/// them; only selected, unlocked states change now.
		/// </summary>
		public void Shift(int hue, int saturation, int brightness)
		{
			for (int i = 0; i < this.states.Count; i++)
			{
				ControlState state = this.items[i];
				state.Colorize = false;
				state.Hue = hue;
				state.Saturation = saturation;
				state.Brightness = brightness;
				state.Apply();
			}
		}

		/// <summary>
		/// Same as Shift, but Colorize = true selects colorize mode in ColorShifter.
		/// </summary>
		public void Colorize(int hue, int saturation, int brightness)
		{
			for (int i = 0; i < this.states.Count; i++)
			{
				ControlState state = this.items[i];
				state.Colorize = true;
				state.Hue = hue;
				state.Saturation = saturation;
				state.Brightness = brightness;
				state.Apply();
			}
		}

		/// <summary>
		/// Leaves hue, saturation and the Colorize mode as the last Shift or Colorize call set
		/// them. Example: after Colorize(200, 50, 0), SetBrightness(10) applies hue 200, saturation
		/// 50 and brightness 10 in colorize mode.
		/// </summary>
		public void SetBrightness(int brightness)
		{
			for (int i = 0; i < this.states.Count; i++)
			{
				ControlState state = this.items[i];
				state.Brightness = brightness;
				state.Apply();
			}
		}

		/// <summary>
		/// The palette state is added first, then one state per element value that is a SkinElement
		/// with Colorizable set; other values are skipped. Add overwrites on a case-insensitive key
		/// match, so an element named like an earlier key replaces that entry.
		/// </summary>
		private ControlStateCollection CreateStates(Skin skin)
		{
			ControlStateCollection collection = new ControlStateCollection();
			PaletteState paletteState = new PaletteState(this.skin.Palette);
			collection.Add(SkinStrings.Get(3356), paletteState);
			ICollection values = this.skin.Elements.Values;
			foreach (object value in values)
			{
				SkinElement element = value as SkinElement;
				if (element != null)
				{
					if (element.Colorizable)
					{
						ElementState elementState = new ElementState(element);
						collection.Add(element.Name, elementState);
					}
				}
			}
			return collection;
		}

		/// <summary>
		/// Returns the live table, not a copy; it is null once the colorizer is disposed.
		/// </summary>
		public ControlStateCollection States
		{
			get
			{
				return this.states;
			}
		}

		/// <summary>
		/// Per-element state: holds clones of the element's bitmaps and copies of its seven colors
		/// as the baseline, writes shifted results into the element, and tracks which of colors,
		/// images and glyphs are pending a save.
		/// </summary>
		internal sealed class ElementState : ControlState, IDisposable
		{
			/// <summary>
			/// The live element; Apply, Revert and the property setters write into it.
			/// </summary>
			private SkinElement element;
			/// <summary>
			/// Baseline bitmaps cloned from the element. They are owned by this state: Capture
			/// replaces them and Dispose frees them. Each is null when the element had no image in
			/// that slot at the time the clone was taken.
			/// </summary>
			private SkinBitmap background;
			private SkinBitmap glyph1;
			private SkinBitmap glyph2;
			private SkinBitmap glyph3;
			private SkinBitmap glyph4;
			private SkinBitmap glyph5;
			private SkinBitmap overlay;
			private SkinBitmap glyphSource;
			/// <summary>
			/// Baseline colors read from the element in the constructor; they are the source for
			/// AdjustColors and are written back by Revert and RevertColors.
			/// </summary>
			private SkinColor backColor;
			private SkinColor lightColor;
			private SkinColor borderColor;
			private SkinColor darkColor;
			private SkinColor foreColor;
			private SkinColor disabledColor;
			private SkinColor hotColor;
			/// <summary>
			/// Zero means no change: Apply does nothing unless at least one of the three is
			/// non-zero.
			/// </summary>
			private int hue;
			private int saturation;
			private int brightness;
			private bool selected;
			private bool locked;
			private bool changeImages;
			private bool changeGlyphs;
			private bool changeColors;
			private bool preserveGrays;
			/// <summary>
			/// Set by the matching Adjust method, and cleared by Revert, the matching Revert method
			/// and Save; IsModified ORs the three together.
			/// </summary>
			private bool colorsModified;
			private bool imagesModified;
			private bool glyphsModified;
			private bool colorize;
			private bool disposed;

			/// <summary>
			/// Delegates to the element constructor using the node's element.
			/// </summary>
			public ElementState(ElementNode node) : this(node.Element)
			{
			}

			/// <summary>
			/// A new state is unselected and unlocked, has all three categories enabled and starts
			/// in colorize mode. Because it is unselected, Apply does nothing until Selected is
			/// set.
			/// </summary>
			public ElementState(SkinElement element)
			{
				this.element = element;
				this.locked = false;
				this.selected = false;
				this.changeImages = true;
				this.changeGlyphs = true;
				this.changeColors = true;
				this.colorize = true;
				this.preserveGrays = false;
				if (element.BackgroundImage != null)
				{
					this.background = (SkinBitmap)element.BackgroundImage.Clone();
				}
				if (element.GlyphImage1 != null)
				{
					this.glyph1 = (SkinBitmap)element.GlyphImage1.Clone();
				}
				if (element.GlyphImage2 != null)
				{
					this.glyph2 = (SkinBitmap)element.GlyphImage2.Clone();
				}
				if (element.GlyphImage3 != null)
				{
					this.glyph3 = (SkinBitmap)element.GlyphImage3.Clone();
				}
				if (element.GlyphImage4 != null)
				{
					this.glyph4 = (SkinBitmap)element.GlyphImage4.Clone();
				}
				if (element.GlyphImage5 != null)
				{
					this.glyph5 = (SkinBitmap)element.GlyphImage5.Clone();
				}
				if (element.OverlayImage != null)
				{
					this.overlay = (SkinBitmap)element.OverlayImage.Clone();
				}
				if (element.GlyphSource != null)
				{
					this.glyphSource = (SkinBitmap)element.GlyphSource.Clone();
				}
				this.backColor = element.BackColor;
				this.lightColor = element.LightColor;
				this.borderColor = element.BorderColor;
				this.darkColor = element.DarkColor;
				this.disabledColor = element.DisabledColor;
				this.hotColor = element.HotColor;
				this.foreColor = element.ForeColor;
			}

			/// <summary>
			/// Runs only when the state is selected, not locked and at least one value is non-zero.
			/// Example: hue 0, saturation 0, brightness 0 on a selected state leaves the element as
			/// the previous Apply left it; Revert is what restores the baseline. The three
			/// categories run independently, each gated by its own flag.
			/// </summary>
			public void Apply()
			{
				if (this.selected)
				{
					if (!this.locked)
					{
						if ((this.hue != 0) || (this.saturation != 0) || (this.brightness != 0))
						{
							if (this.changeImages)
							{
								this.AdjustImages();
							}
							if (this.changeGlyphs)
							{
								this.AdjustGlyphs();
							}
							if (this.changeColors)
							{
								this.AdjustColors();
							}
						}
					}
				}
			}

			/// <summary>
			/// Copies baseline pixels into the element's existing bitmaps, and only where both the
			/// live slot and the baseline exist. It then restores all seven colors, zeroes the
			/// three values and clears the modified flags. Selection and the Change flags are kept;
			/// a locked state is left untouched.
			/// </summary>
			public void Revert()
			{
				if (!this.locked)
				{
					if ((this.element.BackgroundImage != null) && (this.background != null))
					{
						this.element.BackgroundImage.CopyFrom(this.background);
					}
					if ((this.element.GlyphImage1 != null) && (this.glyph1 != null))
					{
						this.element.GlyphImage1.CopyFrom(this.glyph1);
					}
					if ((this.element.GlyphImage2 != null) && (this.glyph2 != null))
					{
						this.element.GlyphImage2.CopyFrom(this.glyph2);
					}
					if ((this.element.GlyphImage3 != null) && (this.glyph3 != null))
					{
						this.element.GlyphImage3.CopyFrom(this.glyph3);
					}
					if ((this.element.GlyphImage4 != null) && (this.glyph4 != null))
					{
						this.element.GlyphImage4.CopyFrom(this.glyph4);
					}
					if ((this.element.GlyphImage5 != null) && (this.glyph5 != null))
					{
						this.element.GlyphImage5.CopyFrom(this.glyph5);
					}
					if ((this.element.OverlayImage != null) && (this.overlay != null))
					{
						this.element.OverlayImage.CopyFrom(this.overlay);
					}
					if ((this.element.GlyphSource != null) && (this.glyphSource != null))
					{
						this.element.GlyphSource.CopyFrom(this.glyphSource);
					}
					this.element.BackColor = this.backColor;
					this.element.ForeColor = this.foreColor;
					this.element.BorderColor = this.borderColor;
					this.element.LightColor = this.lightColor;
					this.element.DarkColor = this.darkColor;
					this.element.DisabledColor = this.disabledColor;
					this.element.HotColor = this.hotColor;
					this.hue = 0;
					this.saturation = 0;
					this.brightness = 0;
					this.colorsModified = false;
					this.imagesModified = false;
					this.glyphsModified = false;
				}
			}

			/// <summary>
			/// Makes the element's current value for one property the new baseline, so later Apply
			/// and Revert work from it. Name is matched against keys from SkinStrings; a null or
			/// unmatched name does nothing. Disabled and hot colors have no branch here and keep
			/// their construction-time baseline.
			/// </summary>
			public void Capture(string name)
			{
				if (name != null)
				{
					if (name == SkinStrings.Get(3375))
					{
						this.backColor = this.element.BackColor;
					}
					else if (name == SkinStrings.Get(3394))
					{
						this.foreColor = this.element.ForeColor;
					}
					else if (name == SkinStrings.Get(3425))
					{
						this.borderColor = this.element.BorderColor;
					}
					else if (name == SkinStrings.Get(3448))
					{
						this.lightColor = this.element.LightColor;
					}
					else if (name == SkinStrings.Get(3467))
					{
						this.darkColor = this.element.DarkColor;
					}
					else if (name == SkinStrings.Get(833))
					{
						// The old clone is disposed before it is replaced. If the element's image
						// is now null, the baseline stays null and Revert skips that slot.
						if (this.background != null)
						{
							this.background.Dispose(false);
							this.background = null;
						}
						if (this.element.BackgroundImage != null)
						{
							this.background = (SkinBitmap)this.element.BackgroundImage.Clone();
						}
					}
					else if (name == SkinStrings.Get(852))
					{
						if (this.glyph1 != null)
						{
							this.glyph1.Dispose(false);
							this.glyph1 = null;
						}
						if (this.element.GlyphImage1 != null)
						{
							this.glyph1 = (SkinBitmap)this.element.GlyphImage1.Clone();
						}
					}
					else if (name == SkinStrings.Get(873))
					{
						if (this.glyph2 != null)
						{
							this.glyph2.Dispose(false);
							this.glyph2 = null;
						}
						if (this.element.GlyphImage2 != null)
						{
							this.glyph2 = (SkinBitmap)this.element.GlyphImage2.Clone();
						}
					}
					else if (name == SkinStrings.Get(894))
					{
						if (this.glyph3 != null)
						{
							this.glyph3.Dispose(false);
							this.glyph3 = null;
						}
						if (this.element.GlyphImage3 != null)
						{
							this.glyph3 = (SkinBitmap)this.element.GlyphImage3.Clone();
						}
					}
					else if (name == SkinStrings.Get(915))
					{
						if (this.glyph4 != null)
						{
							this.glyph4.Dispose(false);
							this.glyph4 = null;
						}
						if (this.element.GlyphImage4 != null)
						{
							this.glyph4 = (SkinBitmap)this.element.GlyphImage4.Clone();
						}
					}
					else if (name == SkinStrings.Get(936))
					{
						if (this.glyph5 != null)
						{
							this.glyph5.Dispose(false);
							this.glyph5 = null;
						}
						if (this.element.GlyphImage5 != null)
						{
							this.glyph5 = (SkinBitmap)this.element.GlyphImage5.Clone();
						}
					}
					else if (name == SkinStrings.Get(986))
					{
						if (this.glyphSource != null)
						{
							this.glyphSource.Dispose(false);
							this.glyphSource = null;
						}
						if (this.element.GlyphSource != null)
						{
							this.glyphSource = (SkinBitmap)this.element.GlyphSource.Clone();
						}
					}
					else if (name == SkinStrings.Get(957))
					{
						if (this.overlay != null)
						{
							this.overlay.Dispose(false);
							this.overlay = null;
						}
						if (this.element.OverlayImage != null)
						{
							this.overlay = (SkinBitmap)this.element.OverlayImage.Clone();
						}
					}
				}
			}

			/// <summary>
			/// Writes into the document section named after the element. Empty colors are skipped,
			/// so an existing key for that color keeps its earlier value. Each image is written to
			/// a file under folder and, as an encoded copy, into document.Resources under the same
			/// file name.
			/// </summary>
			public void Save(SkinDocument document, string folder)
			{
				SkinSection section = document.Sections[this.element.Name];
				byte[] data;
				byte[] glyphData;
				if (this.colorsModified)
				{
					if (!this.element.BackColor.IsEmpty)
					{
						section[SkinStrings.Get(3486)] = SkinSerializer.ColorToString(this.element.BackColor);
					}
					if (!this.element.ForeColor.IsEmpty)
					{
						section[SkinStrings.Get(3505)] = SkinSerializer.ColorToString(this.element.ForeColor);
					}
					if (!this.element.BorderColor.IsEmpty)
					{
						section[SkinStrings.Get(3536)] = SkinSerializer.ColorToString(this.element.BorderColor);
					}
					if (!this.element.LightColor.IsEmpty)
					{
						section[SkinStrings.Get(3559)] = SkinSerializer.ColorToString(this.element.LightColor);
					}
					if (!this.element.DarkColor.IsEmpty)
					{
						section[SkinStrings.Get(3578)] = SkinSerializer.ColorToString(this.element.DarkColor);
					}
					if (!this.element.DisabledColor.IsEmpty)
					{
						section[SkinStrings.Get(3597)] = SkinSerializer.ColorToString(this.element.DisabledColor);
					}
					if (!this.element.HotColor.IsEmpty)
					{
						section[SkinStrings.Get(3632)] = SkinSerializer.ColorToString(this.element.HotColor);
					}
					this.colorsModified = false;
				}
				if (this.imagesModified)
				{
					if (this.element.BackgroundImage != null)
					{
						// File.WriteAllBytes creates the file or overwrites it; the file name
						// comes from the element, and Path.Combine prefixes the folder.
						data = SkinSerializer.GetBytes(this.element.BackgroundImage);
						File.WriteAllBytes(Path.Combine(folder, this.element.BackgroundFile), data);
						document.Resources[this.element.BackgroundFile] = SkinSerializer.Encode(data);
					}
					if (this.element.OverlayImage != null)
					{
						data = SkinSerializer.GetBytes(this.element.OverlayImage);
						File.WriteAllBytes(Path.Combine(folder, this.element.OverlayFile), data);
						document.Resources[this.element.OverlayFile] = SkinSerializer.Encode(data);
					}
					this.imagesModified = false;
				}
				// For glyph types other than ImageGlyph, AdjustImages shifts the glyph bitmaps and
				// sets imagesModified, not glyphsModified; the second condition makes sure those
				// glyphs are still written whenever Save runs.
				if (this.glyphsModified || (this.element.GlyphType != GlyphType.ImageGlyph))
				{
					if (this.element.GlyphImage1 != null)
					{
						glyphData = SkinSerializer.GetBytes(this.element.GlyphImage1);
						File.WriteAllBytes(Path.Combine(folder, this.element.GlyphFile1), glyphData);
						document.Resources[this.element.GlyphFile1] = SkinSerializer.Encode(glyphData);
					}
					if (this.element.GlyphImage2 != null)
					{
						glyphData = SkinSerializer.GetBytes(this.element.GlyphImage2);
						File.WriteAllBytes(Path.Combine(folder, this.element.GlyphFile2), glyphData);
						document.Resources[this.element.GlyphFile2] = SkinSerializer.Encode(glyphData);
					}
					if (this.element.GlyphImage3 != null)
					{
						glyphData = SkinSerializer.GetBytes(this.element.GlyphImage3);
						File.WriteAllBytes(Path.Combine(folder, this.element.GlyphFile3), glyphData);
						document.Resources[this.element.GlyphFile3] = SkinSerializer.Encode(glyphData);
					}
					if (this.element.GlyphImage4 != null)
					{
						glyphData = SkinSerializer.GetBytes(this.element.GlyphImage4);
						File.WriteAllBytes(Path.Combine(folder, this.element.GlyphFile4), glyphData);
						document.Resources[this.element.GlyphFile4] = SkinSerializer.Encode(glyphData);
					}
					if (this.element.GlyphImage5 != null)
					{
						glyphData = SkinSerializer.GetBytes(this.element.GlyphImage5);
						File.WriteAllBytes(Path.Combine(folder, this.element.GlyphFile5), glyphData);
						document.Resources[this.element.GlyphFile5] = SkinSerializer.Encode(glyphData);
					}
					this.glyphsModified = false;
				}
			}

			/// <summary>
			/// Gates Apply only; Revert, Save and the Change setters ignore it.
			/// </summary>
			public bool Selected
			{
				get
				{
					return this.selected;
				}
				set
				{
					this.selected = value;
				}
			}

			public bool Locked
			{
				get
				{
					return this.locked;
				}
				set
				{
					this.locked = value;
				}
			}

			/// <summary>
			/// Stored only; the value takes effect on the next Apply.
			/// </summary>
			public int Hue
			{
				get
				{
					return this.hue;
				}
				set
				{
					this.hue = value;
				}
			}

			public int Saturation
			{
				get
				{
					return this.saturation;
				}
				set
				{
					this.saturation = value;
				}
			}

			public int Brightness
			{
				get
				{
					return this.brightness;
				}
				set
				{
					this.brightness = value;
				}
			}

			public bool PreserveGrays
			{
				get
				{
					return this.preserveGrays;
				}
				set
				{
					this.preserveGrays = value;
				}
			}

			public bool Colorize
			{
				get
				{
					return this.colorize;
				}
				set
				{
					this.colorize = value;
				}
			}

			/// <summary>
			/// Acts only on a real change. Turning images off on an unlocked state restores the
			/// image baselines at once and clears imagesModified; turning them on does not reapply,
			/// so Apply must be called afterwards.
			/// </summary>
			public bool ChangeImages
			{
				get
				{
					return this.changeImages;
				}
				set
				{
					if (value != this.changeImages)
					{
						this.changeImages = value;
						if (!this.changeImages && !this.locked)
						{
							this.RevertImages();
						}
					}
				}
			}

			/// <summary>
			/// Works like ChangeImages, but restores glyphs through RevertGlyphs.
			/// </summary>
			public bool ChangeGlyphs
			{
				get
				{
					return this.changeGlyphs;
				}
				set
				{
					if (value != this.changeGlyphs)
					{
						this.changeGlyphs = value;
						if (!this.changeGlyphs && !this.locked)
						{
							this.RevertGlyphs();
						}
					}
				}
			}

			/// <summary>
			/// Works like ChangeImages, but restores the seven colors through RevertColors.
			/// </summary>
			public bool ChangeColors
			{
				get
				{
					return this.changeColors;
				}
				set
				{
					if (value != this.changeColors)
					{
						this.changeColors = value;
						if (!this.changeColors && !this.locked)
						{
							this.RevertColors();
						}
					}
				}
			}

			/// <summary>
			/// True while any category has been adjusted since the last Revert or Save;
			/// SkinColorizer.Save uses it to decide what to write.
			/// </summary>
			public bool IsModified
			{
				get
				{
					return this.colorsModified || this.imagesModified || this.glyphsModified;
				}
			}

			public void Dispose()
			{
				this.Dispose(true);
				GC.SuppressFinalize(this);
			}

			/// <summary>
			/// Frees only the baseline clones this state owns; the element's live bitmaps belong to
			/// the skin and are left alone. A second call does nothing.
			/// </summary>
			internal void Dispose(bool disposing)
			{
				if (disposing && !this.disposed)
				{
					if (this.background != null)
					{
						this.background.Dispose(false);
					}
					if (this.glyph1 != null)
					{
						this.glyph1.Dispose(false);
					}
					if (this.glyph2 != null)
					{
						this.glyph2.Dispose(false);
					}
					if (this.glyph3 != null)
					{
						this.glyph3.Dispose(false);
					}
					if (this.glyph4 != null)
					{
						this.glyph4.Dispose(false);
					}
					if (this.glyph5 != null)
					{
						this.glyph5.Dispose(false);
					}
					if (this.overlay != null)
					{
						this.overlay.Dispose(false);
					}
					if (this.glyphSource != null)
					{
						this.glyphSource.Dispose(false);
					}
					this.element = null;
					this.background = null;
					this.glyph1 = null;
					this.glyph2 = null;
					this.glyph3 = null;
					this.glyph4 = null;
					this.glyph5 = null;
					this.glyphSource = null;
					this.overlay = null;
					this.disposed = true;
				}
			}

			/// <summary>
			/// Capitalizes only the first character of the element name and lowercases the rest,
			/// then passes both into a format string from SkinStrings. Example: "BUTTON" gives 'B'
			/// and "utton". An empty name throws IndexOutOfRangeException.
			/// </summary>
			public override string ToString()
			{
				return string.Format(SkinStrings.Get(3667), char.ToUpper(this.element.Name[0]), this.element.Name.Substring(1).ToLower());
			}

			/// <summary>
			/// The background, the overlay and, for glyph types other than ImageGlyph, the five
			/// glyph images are all shifted through BackgroundMask. The baseline clone is the
			/// source and the element's bitmap is the target, so repeated calls do not build on
			/// each other. The flag is set even when no slot had a baseline.
			/// </summary>
			private void AdjustImages()
			{
				if (this.background != null)
				{
					ColorShifter.Shift(this.background, this.element.BackgroundImage, this.element.BackgroundMask, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
				}
				if (this.overlay != null)
				{
					ColorShifter.Shift(this.overlay, this.element.OverlayImage, this.element.BackgroundMask, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
				}
				if (this.element.GlyphType != GlyphType.ImageGlyph)
				{
					if (this.glyph1 != null)
					{
						ColorShifter.Shift(this.glyph1, this.element.GlyphImage1, this.element.BackgroundMask, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
					}
					if (this.glyph2 != null)
					{
						ColorShifter.Shift(this.glyph2, this.element.GlyphImage2, this.element.BackgroundMask, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
					}
					if (this.glyph3 != null)
					{
						ColorShifter.Shift(this.glyph3, this.element.GlyphImage3, this.element.BackgroundMask, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
					}
					if (this.glyph4 != null)
					{
						ColorShifter.Shift(this.glyph4, this.element.GlyphImage4, this.element.BackgroundMask, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
					}
					if (this.glyph5 != null)
					{
						ColorShifter.Shift(this.glyph5, this.element.GlyphImage5, this.element.BackgroundMask, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
					}
				}
				this.imagesModified = true;
			}

			/// <summary>
			/// When a glyph source baseline exists, only that bitmap is shifted, using GlyphMask.
			/// Otherwise, ImageGlyph types shift their five glyph images. Any other glyph type with
			/// no source changes nothing here, because its glyphs are handled by AdjustImages.
			/// </summary>
			private void AdjustGlyphs()
			{
				if (this.glyphSource != null)
				{
					ColorShifter.Shift(this.glyphSource, this.element.GlyphSource, this.element.GlyphMask, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
				}
				else if (this.element.GlyphType == GlyphType.ImageGlyph)
				{
					if (this.glyph1 != null)
					{
						ColorShifter.Shift(this.glyph1, this.element.GlyphImage1, this.element.GlyphMask, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
					}
					if (this.glyph2 != null)
					{
						ColorShifter.Shift(this.glyph2, this.element.GlyphImage2, this.element.GlyphMask, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
					}
					if (this.glyph3 != null)
					{
						ColorShifter.Shift(this.glyph3, this.element.GlyphImage3, this.element.GlyphMask, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
					}
					if (this.glyph4 != null)
					{
						ColorShifter.Shift(this.glyph4, this.element.GlyphImage4, this.element.GlyphMask, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
					}
					if (this.glyph5 != null)
					{
						ColorShifter.Shift(this.glyph5, this.element.GlyphImage5, this.element.GlyphMask, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
					}
				}
				this.glyphsModified = true;
			}

			/// <summary>
			/// Each color is computed from its baseline, so calling this twice with the same values
			/// gives the same result.
			/// </summary>
			private void AdjustColors()
			{
				this.element.BackColor = ColorShifter.Shift(this.backColor, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
				this.element.BorderColor = ColorShifter.Shift(this.borderColor, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
				this.element.LightColor = ColorShifter.Shift(this.lightColor, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
				this.element.DarkColor = ColorShifter.Shift(this.darkColor, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
				this.element.DisabledColor = ColorShifter.Shift(this.disabledColor, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
				this.element.ForeColor = ColorShifter.Shift(this.foreColor, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
				this.element.HotColor = ColorShifter.Shift(this.hotColor, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
				this.colorsModified = true;
			}

			/// <summary>
			/// Follows the same split as AdjustImages: glyph slots are restored here only for glyph
			/// types other than ImageGlyph. Each copy is guarded only by whether the element's slot
			/// exists.
			/// </summary>
			private void RevertImages()
			{
				if (this.element.BackgroundImage != null)
				{
					this.element.BackgroundImage.CopyFrom(this.background);
				}
				if (this.element.OverlayImage != null)
				{
					this.element.OverlayImage.CopyFrom(this.overlay);
				}
				if (this.element.GlyphType != GlyphType.ImageGlyph)
				{
					if (this.element.GlyphImage1 != null)
					{
						this.element.GlyphImage1.CopyFrom(this.glyph1);
					}
					if (this.element.GlyphImage2 != null)
					{
						this.element.GlyphImage2.CopyFrom(this.glyph2);
					}
					if (this.element.GlyphImage3 != null)
					{
						this.element.GlyphImage3.CopyFrom(this.glyph3);
					}
					if (this.element.GlyphImage4 != null)
					{
						this.element.GlyphImage4.CopyFrom(this.glyph4);
					}
					if (this.element.GlyphImage5 != null)
					{
						this.element.GlyphImage5.CopyFrom(this.glyph5);
					}
				}
				this.imagesModified = false;
			}

			/// <summary>
			/// Mirrors AdjustGlyphs: the glyph source if the element has one, otherwise the five
			/// glyph images for ImageGlyph types.
			/// </summary>
			private void RevertGlyphs()
			{
				if (this.element.GlyphSource != null)
				{
					this.element.GlyphSource.CopyFrom(this.glyphSource);
				}
				else if (this.element.GlyphType == GlyphType.ImageGlyph)
				{
					if (this.element.GlyphImage1 != null)
					{
						this.element.GlyphImage1.CopyFrom(this.glyph1);
					}
					if (this.element.GlyphImage2 != null)
					{
						this.element.GlyphImage2.CopyFrom(this.glyph2);
					}
					if (this.element.GlyphImage3 != null)
					{
						this.element.GlyphImage3.CopyFrom(this.glyph3);
					}
					if (this.element.GlyphImage4 != null)
					{
						this.element.GlyphImage4.CopyFrom(this.glyph4);
					}
					if (this.element.GlyphImage5 != null)
					{
						this.element.GlyphImage5.CopyFrom(this.glyph5);
					}
				}
				this.glyphsModified = false;
			}

			/// <summary>
			/// Restores all seven baseline colors, including disabled and hot.
			/// </summary>
			private void RevertColors()
			{
				this.element.BackColor = this.backColor;
				this.element.ForeColor = this.foreColor;
				this.element.BorderColor = this.borderColor;
				this.element.LightColor = this.lightColor;
				this.element.DarkColor = this.darkColor;
				this.element.DisabledColor = this.disabledColor;
				this.element.HotColor = this.hotColor;
				this.colorsModified = false;
			}

			/// <summary>
			/// Hidden from property grids by Browsable(false).
			/// </summary>
			[Browsable(false)]
			internal SkinElement Element
			{
				get
				{
					return this.element;
				}
			}
		}

		/// <summary>
		/// Palette state: keeps baseline copies of the palette's 32 colors and writes shifted
		/// colors back into the palette. It has no images, so only the color category applies.
		/// </summary>
		internal sealed class PaletteState : ControlState, IDisposable
		{
			private SkinPalette palette;
			/// <summary>
			/// Baseline colors: the source for Apply, restored by Revert and replaced by Capture.
			/// </summary>
			private SkinColor color1;
			private SkinColor color2;
			private SkinColor color3;
			private SkinColor color4;
			private SkinColor color5;
			private SkinColor color6;
			private SkinColor color7;
			private SkinColor color8;
			private SkinColor color9;
			private SkinColor color10;
			private SkinColor color11;
			private SkinColor color12;
			private SkinColor color13;
			private SkinColor color14;
			private SkinColor color15;
			private SkinColor color16;
			private SkinColor color17;
			private SkinColor color18;
			private SkinColor color19;
			private SkinColor color20;
			private SkinColor color21;
			private SkinColor color22;
			private SkinColor color23;
			private SkinColor color24;
			private SkinColor color25;
			private SkinColor color26;
			private SkinColor color27;
			private SkinColor color28;
			private SkinColor color29;
			private SkinColor color30;
			private SkinColor color31;
			private SkinColor color32;
			private int hue;
			private int saturation;
			private int brightness;
			private bool locked;
			private bool selected;
			private bool preserveGrays;
			private bool changeColors;
			/// <summary>
			/// Set by Apply; cleared by Revert and Save.
			/// </summary>
			private bool modified;
			private bool colorize;
			private bool disposed;

			/// <summary>
			/// colorize is left at false here, so until Shift or Colorize sets it, Apply runs in
			/// shift mode.
			/// </summary>
			public PaletteState(SkinPalette palette)
			{
				this.locked = false;
				this.selected = false;
				this.preserveGrays = false;
				this.changeColors = true;
				this.palette = palette;
				this.color1 = palette.Color1;
				this.color2 = palette.Color2;
				this.color3 = palette.Color3;
				this.color4 = palette.Color4;
				this.color5 = palette.Color5;
				this.color6 = palette.Color6;
				this.color7 = palette.Color7;
				this.color8 = palette.Color8;
				this.color9 = palette.Color9;
				this.color10 = palette.Color10;
				this.color11 = palette.Color11;
				this.color12 = palette.Color12;
				this.color13 = palette.Color13;
				this.color14 = palette.Color14;
				this.color15 = palette.Color15;
				this.color16 = palette.Color16;
				this.color17 = palette.Color17;
				this.color18 = palette.Color18;
				this.color19 = palette.Color19;
				this.color20 = palette.Color20;
				this.color21 = palette.Color21;
				this.color22 = palette.Color22;
				this.color23 = palette.Color23;
				this.color24 = palette.Color24;
				this.color25 = palette.Color25;
				this.color26 = palette.Color26;
				this.color27 = palette.Color27;
				this.color28 = palette.Color28;
				this.color29 = palette.Color29;
				this.color30 = palette.Color30;
				this.color31 = palette.Color31;
				this.color32 = palette.Color32;
			}

			/// <summary>
			/// Category groups the property in a property grid; ReadOnly(true) shows it there
			/// without allowing edits.
			/// </summary>
			[Category("Design"), ReadOnly(true)]
			public bool Selected
			{
				get
				{
					return this.selected;
				}
				set
				{
					this.selected = value;
				}
			}

			[Category("Design")]
			public bool Locked
			{
				get
				{
					return this.locked;
				}
				set
				{
					this.locked = value;
				}
			}

			/// <summary>
			/// Browsable(false) hides the value from property grids; it is set through the
			/// colorizer instead.
			/// </summary>
			[Browsable(false)]
			public int Hue
			{
				get
				{
					return this.hue;
				}
				set
				{
					this.hue = value;
				}
			}

			[Browsable(false)]
			public int Saturation
			{
				get
				{
					return this.saturation;
				}
				set
				{
					this.saturation = value;
				}
			}

			[Browsable(false)]
			public int Brightness
			{
				get
				{
					return this.brightness;
				}
				set
				{
					this.brightness = value;
				}
			}

			public bool Colorize
			{
				get
				{
					return this.colorize;
				}
				set
				{
					this.colorize = value;
				}
			}

			public bool PreserveGrays
			{
				get
				{
					return this.preserveGrays;
				}
				set
				{
					this.preserveGrays = value;
				}
			}

			/// <summary>
			/// Turning colors off calls Revert, which restores all 32 colors, zeroes the three
			/// values and clears modified; turning them on does not reapply.
			/// </summary>
			public bool ChangeColors
			{
				get
				{
					return this.changeColors;
				}
				set
				{
					if (value != this.changeColors)
					{
						this.changeColors = value;
						if (!this.changeColors)
						{
							this.Revert();
						}
					}
				}
			}

			/// <summary>
			/// Always reports false and ignores assignment, so SetOptions has no image effect on
			/// the palette.
			/// </summary>
			public bool ChangeImages
			{
				get
				{
					return false;
				}
				set
				{
				}
			}

			public bool ChangeGlyphs
			{
				get
				{
					return false;
				}
				set
				{
				}
			}

			public bool IsModified
			{
				get
				{
					return this.modified;
				}
			}

			/// <summary>
			/// Writes into the section whose name comes from SkinStrings, and only after an Apply
			/// since the last Save or Revert. Empty colors are skipped, so their existing keys keep
			/// their earlier values.
			/// </summary>
			public void Save(SkinDocument document, string folder)
			{
				SkinSection section = document.Sections[SkinStrings.Get(187)];
				if (this.modified)
				{
					if (!this.palette.Color1.IsEmpty)
					{
						section[SkinStrings.Get(3680)] = SkinSerializer.ColorToString(this.palette.Color1);
					}
					if (!this.palette.Color2.IsEmpty)
					{
						section[SkinStrings.Get(3699)] = SkinSerializer.ColorToString(this.palette.Color2);
					}
					if (!this.palette.Color3.IsEmpty)
					{
						section[SkinStrings.Get(3720)] = SkinSerializer.ColorToString(this.palette.Color3);
					}
					if (!this.palette.Color4.IsEmpty)
					{
						section[SkinStrings.Get(3747)] = SkinSerializer.ColorToString(this.palette.Color4);
					}
					if (!this.palette.Color5.IsEmpty)
					{
						section[SkinStrings.Get(3778)] = SkinSerializer.ColorToString(this.palette.Color5);
					}
					if (!this.palette.Color6.IsEmpty)
					{
						section[SkinStrings.Get(3787)] = SkinSerializer.ColorToString(this.palette.Color6);
					}
					if (!this.palette.Color7.IsEmpty)
					{
						section[SkinStrings.Get(3800)] = SkinSerializer.ColorToString(this.palette.Color7);
					}
					if (!this.palette.Color8.IsEmpty)
					{
						section[SkinStrings.Get(3823)] = SkinSerializer.ColorToString(this.palette.Color8);
					}
					if (!this.palette.Color9.IsEmpty)
					{
						section[SkinStrings.Get(3840)] = SkinSerializer.ColorToString(this.palette.Color9);
					}
					if (!this.palette.Color10.IsEmpty)
					{
						section[SkinStrings.Get(3861)] = SkinSerializer.ColorToString(this.palette.Color10);
					}
					if (!this.palette.Color11.IsEmpty)
					{
						section[SkinStrings.Get(3884)] = SkinSerializer.ColorToString(this.palette.Color11);
					}
					if (!this.palette.Color12.IsEmpty)
					{
						section[SkinStrings.Get(3909)] = SkinSerializer.ColorToString(this.palette.Color12);
					}
					if (!this.palette.Color13.IsEmpty)
					{
						section[SkinStrings.Get(3938)] = SkinSerializer.ColorToString(this.palette.Color13);
					}
					if (!this.palette.Color14.IsEmpty)
					{
						section[SkinStrings.Get(3963)] = SkinSerializer.ColorToString(this.palette.Color14);
					}
					if (!this.palette.Color15.IsEmpty)
					{
						section[SkinStrings.Get(3982)] = SkinSerializer.ColorToString(this.palette.Color15);
					}
					if (!this.palette.Color16.IsEmpty)
					{
						section[SkinStrings.Get(4009)] = SkinSerializer.ColorToString(this.palette.Color16);
					}
					if (!this.palette.Color17.IsEmpty)
					{
						section[SkinStrings.Get(4024)] = SkinSerializer.ColorToString(this.palette.Color17);
					}
					if (!this.palette.Color18.IsEmpty)
					{
						section[SkinStrings.Get(4043)] = SkinSerializer.ColorToString(this.palette.Color18);
					}
					if (!this.palette.Color19.IsEmpty)
					{
						section[SkinStrings.Get(4060)] = SkinSerializer.ColorToString(this.palette.Color19);
					}
					if (!this.palette.Color20.IsEmpty)
					{
						section[SkinStrings.Get(4075)] = SkinSerializer.ColorToString(this.palette.Color20);
					}
					if (!this.palette.Color21.IsEmpty)
					{
						section[SkinStrings.Get(4114)] = SkinSerializer.ColorToString(this.palette.Color21);
					}
					if (!this.palette.Color22.IsEmpty)
					{
						section[SkinStrings.Get(4139)] = SkinSerializer.ColorToString(this.palette.Color22);
					}
					if (!this.palette.Color23.IsEmpty)
					{
						section[SkinStrings.Get(4160)] = SkinSerializer.ColorToString(this.palette.Color23);
					}
					if (!this.palette.Color24.IsEmpty)
					{
						section[SkinStrings.Get(4175)] = SkinSerializer.ColorToString(this.palette.Color24);
					}
					if (!this.palette.Color25.IsEmpty)
					{
						section[SkinStrings.Get(4192)] = SkinSerializer.ColorToString(this.palette.Color25);
					}
					if (!this.palette.Color26.IsEmpty)
					{
						section[SkinStrings.Get(4205)] = SkinSerializer.ColorToString(this.palette.Color26);
					}
					if (!this.palette.Color27.IsEmpty)
					{
						section[SkinStrings.Get(4244)] = SkinSerializer.ColorToString(this.palette.Color27);
					}
					if (!this.palette.Color28.IsEmpty)
					{
						section[SkinStrings.Get(4267)] = SkinSerializer.ColorToString(this.palette.Color28);
					}
					if (!this.palette.Color29.IsEmpty)
					{
						section[SkinStrings.Get(4310)] = SkinSerializer.ColorToString(this.palette.Color29);
					}
					if (!this.palette.Color30.IsEmpty)
					{
						section[SkinStrings.Get(4357)] = SkinSerializer.ColorToString(this.palette.Color30);
					}
					if (!this.palette.Color31.IsEmpty)
					{
						section[SkinStrings.Get(4380)] = SkinSerializer.ColorToString(this.palette.Color31);
					}
					if (!this.palette.Color32.IsEmpty)
					{
						section[SkinStrings.Get(4395)] = SkinSerializer.ColorToString(this.palette.Color32);
					}
					this.modified = false;
				}
			}

			/// <summary>
			/// Unlike ElementState, this method checks neither the lock nor the selection; it
			/// restores all 32 colors, zeroes hue, saturation and brightness, and clears modified.
			/// </summary>
			public void Revert()
			{
				this.palette.Color1 = this.color1;
				this.palette.Color2 = this.color2;
				this.palette.Color3 = this.color3;
				this.palette.Color4 = this.color4;
				this.palette.Color5 = this.color5;
				this.palette.Color6 = this.color6;
				this.palette.Color7 = this.color7;
				this.palette.Color8 = this.color8;
				this.palette.Color9 = this.color9;
				this.palette.Color10 = this.color10;
				this.palette.Color11 = this.color11;
				this.palette.Color12 = this.color12;
				this.palette.Color13 = this.color13;
				this.palette.Color14 = this.color14;
				this.palette.Color15 = this.color15;
				this.palette.Color16 = this.color16;
				this.palette.Color17 = this.color17;
				this.palette.Color18 = this.color18;
				this.palette.Color19 = this.color19;
				this.palette.Color20 = this.color20;
				this.palette.Color21 = this.color21;
				this.palette.Color22 = this.color22;
				this.palette.Color23 = this.color23;
				this.palette.Color24 = this.color24;
				this.palette.Color25 = this.color25;
				this.palette.Color26 = this.color26;
				this.palette.Color27 = this.color27;
				this.palette.Color28 = this.color28;
				this.palette.Color29 = this.color29;
				this.palette.Color30 = this.color30;
				this.palette.Color31 = this.color31;
				this.palette.Color32 = this.color32;
				this.hue = 0;
				this.saturation = 0;
				this.brightness = 0;
				this.modified = false;
			}

			/// <summary>
			/// The name is ignored: all 32 current palette colors become the new baseline.
			/// </summary>
			public void Capture(string name)
			{
				this.color1 = this.palette.Color1;
				this.color2 = this.palette.Color2;
				this.color3 = this.palette.Color3;
				this.color4 = this.palette.Color4;
				this.color5 = this.palette.Color5;
				this.color6 = this.palette.Color6;
				this.color7 = this.palette.Color7;
				this.color8 = this.palette.Color8;
				this.color9 = this.palette.Color9;
				this.color10 = this.palette.Color10;
				this.color11 = this.palette.Color11;
				this.color12 = this.palette.Color12;
				this.color13 = this.palette.Color13;
				this.color14 = this.palette.Color14;
				this.color15 = this.palette.Color15;
				this.color16 = this.palette.Color16;
				this.color17 = this.palette.Color17;
				this.color18 = this.palette.Color18;
				this.color19 = this.palette.Color19;
				this.color20 = this.palette.Color20;
				this.color21 = this.palette.Color21;
				this.color22 = this.palette.Color22;
				this.color23 = this.palette.Color23;
				this.color24 = this.palette.Color24;
				this.color25 = this.palette.Color25;
				this.color26 = this.palette.Color26;
				this.color27 = this.palette.Color27;
				this.color28 = this.palette.Color28;
				this.color29 = this.palette.Color29;
				this.color30 = this.palette.Color30;
				this.color31 = this.palette.Color31;
				this.color32 = this.palette.Color32;
			}

			/// <summary>
			/// Each color is computed from its baseline, so repeated calls with the same values
			/// give the same palette. modified is set only when at least one value is non-zero.
			/// </summary>
			public void Apply()
			{
				if (this.selected)
				{
					if (!this.locked && this.changeColors)
					{
						if ((this.hue != 0) || (this.saturation != 0) || (this.brightness != 0))
						{
							this.palette.Color1 = ColorShifter.Shift(this.color1, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color2 = ColorShifter.Shift(this.color2, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color3 = ColorShifter.Shift(this.color3, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color4 = ColorShifter.Shift(this.color4, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color5 = ColorShifter.Shift(this.color5, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color6 = ColorShifter.Shift(this.color6, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color7 = ColorShifter.Shift(this.color7, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color8 = ColorShifter.Shift(this.color8, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color9 = ColorShifter.Shift(this.color9, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color10 = ColorShifter.Shift(this.color10, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color11 = ColorShifter.Shift(this.color11, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color12 = ColorShifter.Shift(this.color12, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color13 = ColorShifter.Shift(this.color13, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color14 = ColorShifter.Shift(this.color14, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color15 = ColorShifter.Shift(this.color15, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color16 = ColorShifter.Shift(this.color16, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color17 = ColorShifter.Shift(this.color17, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color18 = ColorShifter.Shift(this.color18, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color19 = ColorShifter.Shift(this.color19, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color20 = ColorShifter.Shift(this.color20, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color21 = ColorShifter.Shift(this.color21, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color22 = ColorShifter.Shift(this.color22, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color23 = ColorShifter.Shift(this.color23, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color24 = ColorShifter.Shift(this.color24, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color25 = ColorShifter.Shift(this.color25, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color26 = ColorShifter.Shift(this.color26, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color27 = ColorShifter.Shift(this.color27, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color28 = ColorShifter.Shift(this.color28, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color29 = ColorShifter.Shift(this.color29, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color30 = ColorShifter.Shift(this.color30, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color31 = ColorShifter.Shift(this.color31, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.palette.Color32 = ColorShifter.Shift(this.color32, this.hue, this.saturation, this.brightness, this.preserveGrays, this.colorize);
							this.modified = true;
						}
					}
				}
			}

			public void Dispose()
			{
				this.Dispose(true);
				GC.SuppressFinalize(this);
			}

			/// <summary>
			/// Only drops the palette reference; this state owns no bitmaps.
			/// </summary>
			internal void Dispose(bool disposing)
			{
				if (disposing && !this.disposed)
				{
					this.palette = null;
					this.disposed = true;
				}
			}

			/// <summary>
			/// Returns a fixed display string from SkinStrings, whatever the palette contents.
			/// </summary>
			public override string ToString()
			{
				return SkinStrings.Get(4418);
			}

			public SkinPalette Palette
			{
				get
				{
					return this.palette;
				}
			}
		}

		/// <summary>
		/// A name-to-state table over a Hashtable whose hashing and comparison ignore case, so
		/// "Button" and "BUTTON" are one entry.
		/// </summary>
		internal sealed class ControlStateCollection : ICollection, IEnumerable, IDisposable
		{
			private Hashtable table;
			private bool disposed;

			public ControlStateCollection()
			{
				this.table = new Hashtable(CaseInsensitiveHashCodeProvider.Default, CaseInsensitiveComparer.Default);
			}

			/// <summary>
			/// Reports that it is not synchronized and returns a null SyncRoot, so callers cannot
			/// lock on it.
			/// </summary>
			public bool IsSynchronized
			{
				get
				{
					return false;
				}
			}

			public int Count
			{
				get
				{
					return this.table.Count;
				}
			}

			/// <summary>
			/// Copies the state objects, not key/value entries.
			/// </summary>
			public void CopyTo(Array array, int index)
			{
				this.table.Values.CopyTo(array, index);
			}

			public object SyncRoot
			{
				get
				{
					return null;
				}
			}

			/// <summary>
			/// Hands out the Hashtable enumerator, which yields DictionaryEntry items, not
			/// ControlState objects as CopyTo and Values do.
			/// </summary>
			public IEnumerator GetEnumerator()
			{
				return this.table.GetEnumerator();
			}

			public void Dispose()
			{
				this.Dispose(true);
				GC.SuppressFinalize(this);
			}

			/// <summary>
			/// The foreach casts every value to IDisposable and disposes it. The table is then
			/// cleared and set to null, so Count, Values and the indexer throw a
			/// NullReferenceException afterwards.
			/// </summary>
			internal void Dispose(bool disposing)
			{
				if (disposing && !this.disposed)
				{
					ICollection values = this.table.Values;
					foreach (IDisposable disposable in values)
					{
						if (disposable != null)
						{
							disposable.Dispose();
						}
					}
					this.table.Clear();
					this.table = null;
					this.disposed = true;
				}
			}

			/// <summary>
			/// IndexerName renames the compiled indexer from Item to IndexerItem. An unknown name
			/// returns null, because Hashtable yields null and a null reference casts without
			/// error.
			/// </summary>
			[IndexerName("IndexerItem")]
			public ControlState this[string name]
			{
				get
				{
					return (ControlState)this.table[name];
				}
			}

			/// <summary>
			/// Uses indexer assignment instead of Hashtable.Add, so a duplicate name replaces the
			/// earlier state rather than throwing.
			/// </summary>
			internal void Add(string name, ControlState cs)
			{
				this.table[name] = cs;
			}

			public bool Contains(string name)
			{
				return this.table.Contains(name);
			}

			public ICollection Keys
			{
				get
				{
					return this.table.Keys;
				}
			}

			public ICollection Values
			{
				get
				{
					return this.table.Values;
				}
			}
		}

		/// <summary>
		/// Contract shared by the palette and element states. Apply computes from the baseline,
		/// Capture takes a new baseline, Revert restores it, and Save persists pending changes and
		/// clears IsModified.
		/// </summary>
		internal interface ControlState : IDisposable
		{
			int Hue
			{
				get;
				set;
			}

			int Saturation
			{
				get;
				set;
			}

			int Brightness
			{
				get;
				set;
			}

			bool Selected
			{
				get;
				set;
			}

			bool Locked
			{
				get;
				set;
			}

			bool ChangeColors
			{
				get;
				set;
			}

			bool ChangeImages
			{
				get;
				set;
			}

			bool ChangeGlyphs
			{
				get;
				set;
			}

			bool PreserveGrays
			{
				get;
				set;
			}

			bool Colorize
			{
				get;
				set;
			}

			bool IsModified
			{
				get;
			}

			void Save(SkinDocument document, string folder);

			/// <summary>
			/// The name picks which property to take a new baseline for; PaletteState ignores it
			/// and takes all 32 colors.
			/// </summary>
			void Capture(string name);

			void Revert();

			void Apply();
		}
	}
}

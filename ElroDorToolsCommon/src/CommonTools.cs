/*
 * Holds WinForms and VisualBasic helper routines: grayed images, pixel comparison, late-bound
 * property access, splitting a MsgBoxStyle into its parts, control positions relative to their
 * form, caption colours, and right-to-left text layout. The text path runs DrawRTLText →
 * GetRTLTextOptions, which measures the text, mirrors its left edge with GetLeftForRTL and builds
 * flags with GetTextFormatFlags, swapping left and right through ReverseContentAlign first.
 * StringMember<T> reads and writes one named property of another object at run time, routing
 * writes to a control's UI thread when needed. The helpers keep no shared state between calls;
 * TextOptions only carries their results.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ElroDor.Tools.Common
{
    /// <summary>
    /// Apart from ExtractOptionsOfMsgBoxStyle and DoImagesMatch, the methods and properties of this
    /// class are static, so an instance is needed only for those two.
    /// </summary>
    public class CommonTools
    {

        /// <summary>
        /// Returns a new Bitmap of the same size as Image, holding the grayed rendering that
        /// ControlPaint.DrawImageDisabled draws over a transparent background. The result is typed
        /// object, so callers must cast it to Image, and they own the bitmap and should dispose it.
        /// The Graphics is disposed before returning, which releases it without affecting the
        /// bitmap.
        /// </summary>
        public static object GetDisabledImage(Image Image)
        {
            Graphics g;
            Bitmap ret = new Bitmap(Image.Width, Image.Height);
            g = Graphics.FromImage(ret);
            ControlPaint.DrawImageDisabled(g, Image, 0, 0, Color.Transparent);
            g.Dispose();
            return ret;
        }

        /// <summary>
        /// Compares the two bitmaps pixel by pixel with GetPixel, walking column by column, and
        /// returns false at the first differing pixel. The cost grows with width × height.
        /// </summary>
        private bool DoImagesMatch(Bitmap OriginalImage, Bitmap CompareToImage)
        {
            int x;
            int y;
            // Sizes must match first, so every (x, y) taken from OriginalImage is also a valid
            // index into CompareToImage.
            if (OriginalImage.Size != CompareToImage.Size)
            {
                return false;
            }
            for (x = 0; x < OriginalImage.Width; x++)
            {
                for (y = 0; y < OriginalImage.Height; y++)
                    if (OriginalImage.GetPixel(x, y) != CompareToImage.GetPixel(x, y))
                    {
                        return false;
                    }
            }
            return true;
        }

        /// <summary>
        /// Shorthand for StringMember&lt;object&gt;. With T as object, converting the read value
        /// cannot fail with an invalid cast.
        /// </summary>
        public class StringMember : StringMember<object>
        {
        }

        /// <summary>
        /// Binds to one property by name (MemberName) on an arbitrary object (ParentClass) and
        /// reads or writes it through late binding. Both must be set before Value is used; a
        /// missing member surfaces as MissingMemberException.
        /// </summary>
        public class StringMember<T>
        {
            private object _ParentClass;

            private string _MemberName;

            public object ParentClass
            {
                get
                {
                    return _ParentClass;
                }
                set
                {
                    // RuntimeHelpers.GetObjectValue gives a boxed copy of a value-type argument,
                    // so a struct stored here is not shared with the caller's box.
                    _ParentClass = RuntimeHelpers.GetObjectValue(value);
                }
            }

            public string MemberName
            {
                get
                {
                    return _MemberName;
                }
                set
                {
                    _MemberName = value;
                }
            }

            /// <summary>
            /// Reads go straight through GetValue. Writes first read the member, then assign
            /// through AccessValue.
            /// </summary>
            public T Value
            {
                get
                {
                    return GetValue();
                }
                set
                {
                    // This read is discarded. It makes the setter fail with GetValue's clearer
                    // InvalidCastException or MissingMemberException before anything is written.
                    GetValue();
                    try
                    {
                        AccessValue(this, value);
                    }
                    catch (ArgumentException ex)
                    {
                        // Only an ArgumentException carrying exactly this message is retried; any
                        // other ArgumentException is rethrown.
                        if (ex.Message != "Destination array was not long enough. Check destIndex and length, and the array's lower bounds.")
                        {
                            throw ex;
                        }
                        else
                        {
                            // SetMyValue assigns Value again, so the retry repeats the whole
                            // setter, including the read.
                            SetMyValue(value);
                        }
                    }
                }
            }

            private void SetMyValue(T SetValue)
            {
                Value = SetValue;
            }

            private delegate void AccessValueDelegate<T1>(StringMember<T1> Member, T1 Value);

            /// <summary>
            /// Writes Value to Member.MemberName on Member.ParentClass. When the parent is a
            /// Control whose InvokeRequired is true, the call is marshalled with Control.Invoke,
            /// and AccessValue runs again on the control's thread, where InvokeRequired is false
            /// and the else branch does the write.
            /// </summary>
            internal static void AccessValue<T0>(StringMember<T0> Member, T0 Value)
            {
                // InvokeRequired is read by late binding. The `is Control` test runs first, and &&
                // short-circuits, so the late get happens only on controls.
                if (Member.ParentClass is Control && Conversions.ToBoolean(NewLateBinding.LateGet(Member.ParentClass, null, "InvokeRequired", new object[0], null, null, null)))
                {
                    ((Control)Member.ParentClass).Invoke(new AccessValueDelegate<T0>(AccessValue), new object[] { Member, Value });
                }
                else
                {
                    try
                    {
                        // CallByName with CallType.Set assigns the property named MemberName,
                        // passing Value as its single argument.
                        Versioned.CallByName(RuntimeHelpers.GetObjectValue(Member.ParentClass), Member.MemberName, CallType.Set, new object[] { Value });
                    }
                    catch (ArgumentException ex)
                    {
                        if (ex.Message != "Destination array was not long enough. Check destIndex and length, and the array's lower bounds.")
                        {
                            throw ex;
                        }
                        else
                        {
                            AccessValue(Member, Value);
                        }
                    }
                }
            }

            private T GetValue()
            {
                try
                {
                    // Reads the property named MemberName by late binding, then converts the
                    // result to T with VisualBasic conversion rules. An Integer property read as
                    // StringMember<string>, for example, converts rather than failing.
                    return Conversions.ToGenericParameter<T>(RuntimeHelpers.GetObjectValue(Versioned.CallByName(
                            RuntimeHelpers.GetObjectValue(ParentClass), MemberName, CallType.Get, new object[0])
                    ));
                }
                catch (InvalidCastException)
                {
                    // The conversion error is replaced with one that names the expected type T,
                    // and the original exception is not kept.
                    throw new InvalidCastException("The type of member (It got from MemberName) must be a " + typeof(T).Name + ".");
                }
                catch (MissingMemberException)
                {
                    // Re-raised with the parent's runtime type name and the member name, so the
                    // message identifies the object and property that were looked up.
                    throw new MissingMemberException(ParentClass.GetType().Name, MemberName);
                }
            }
        }

        /// <summary>
        /// Holds the parts of a MsgBoxStyle value as ExtractOptionsOfMsgBoxStyle splits them. Icon,
        /// Buttons and DefaultButton are public fields; the rest are properties.
        /// </summary>
        public class DialogOptions
        {
            public MsgBoxStyle Icon;

            public MsgBoxStyle Buttons;

            public MsgBoxStyle DefaultButton;

            public bool DoesHaveItDefaultButton;

            private bool _RightToLeft;
            private bool _RightToLeftLayout;
            private bool _Help;
            private bool _SystemModal;
            private bool _ApplicationModal;
            private MsgBoxStyle _BaseStyle;

            public DialogOptions()
            {
                // A default button is assumed present, so only ExtractOptionsOfMsgBoxStyle's last
                // branch clears this flag.
                DoesHaveItDefaultButton = true;
            }

            public bool RightToLeft
            {
                get
                {
                    return _RightToLeft;
                }
                set
                {
                    _RightToLeft = value;
                }
            }

            public bool RightToLeftLayout
            {
                get
                {
                    return _RightToLeftLayout;
                }
                set
                {
                    _RightToLeftLayout = value;
                }
            }

            public bool Help
            {
                get
                {
                    return _Help;
                }
                set
                {
                    _Help = value;
                }
            }

            public bool SystemModal
            {
                get
                {
                    return _SystemModal;
                }
                set
                {
                    _SystemModal = value;
                }
            }

            public bool ApplicationModal
            {
                get
                {
                    return _ApplicationModal;
                }
                set
                {
                    _ApplicationModal = value;
                }
            }

            public MsgBoxStyle BaseStyle
            {
                get
                {
                    return _BaseStyle;
                }
                set
                {
                    _BaseStyle = value;
                }
            }
        }

        /// <summary>
        /// Splits a MsgBoxStyle bit set into icon, buttons, default button, layout and modality
        /// parts. Example: YesNo | Question | DefaultButton2 = 4 + 32 + 256 = 292 gives IconPart
        /// 292 &amp; 112 = 32 (Question), ButtonsPart 292 &amp; 7 = 4 (YesNo), and DefaultButton2.
        /// </summary>
        public DialogOptions ExtractOptionsOfMsgBoxStyle(MsgBoxStyle Options)
        {
            DialogOptions Values = new DialogOptions();
            // The mask is 16 | 32 | 64 = 112. Exclamation (48) is 16 | 32, so it is caught without
            // being listed.
            MsgBoxStyle IconPart = Options & (MsgBoxStyle.Critical | MsgBoxStyle.Question | MsgBoxStyle.Information);
            // The mask is 1 | 2 | 4 = 7. It also covers YesNoCancel (3) and RetryCancel (5), and
            // OkOnly is 0.
            MsgBoxStyle ButtonsPart = Options & (MsgBoxStyle.OkCancel | MsgBoxStyle.AbortRetryIgnore | MsgBoxStyle.YesNo);
            // An icon part that matches none of these, such as 80 (Critical | Information), leaves
            // Icon at its default zero value.
            if (IconPart == MsgBoxStyle.Critical)
            {
                Values.Icon = MsgBoxStyle.Critical;
            }
            else if (IconPart == MsgBoxStyle.Exclamation)
            {
                Values.Icon = MsgBoxStyle.Exclamation;
            }
            else if (IconPart == MsgBoxStyle.Information)
            {
                Values.Icon = MsgBoxStyle.Information;
            }
            else if (IconPart == MsgBoxStyle.Question)
            {
                Values.Icon = MsgBoxStyle.Question;
            }

            if (ButtonsPart == MsgBoxStyle.OkOnly)
            {
                Values.Buttons = MsgBoxStyle.OkOnly;
            }
            else if (ButtonsPart == MsgBoxStyle.OkCancel)
            {
                Values.Buttons = MsgBoxStyle.OkCancel;
            }
            else if (ButtonsPart == MsgBoxStyle.AbortRetryIgnore)
            {
                Values.Buttons = MsgBoxStyle.AbortRetryIgnore;
            }
            else if (ButtonsPart == MsgBoxStyle.RetryCancel)
            {
                Values.Buttons = MsgBoxStyle.RetryCancel;
            }
            else if (ButtonsPart == MsgBoxStyle.YesNo)
            {
                Values.Buttons = MsgBoxStyle.YesNo;
            }
            else if (ButtonsPart == MsgBoxStyle.YesNoCancel)
            {
                Values.Buttons = MsgBoxStyle.YesNoCancel;
            }

            // DefaultButton1 is 0, so the first button is the default when neither other bit is
            // set.
            if ((Options & (MsgBoxStyle.DefaultButton2 | MsgBoxStyle.DefaultButton3)) == MsgBoxStyle.DefaultButton1)
            {
                Values.DefaultButton = MsgBoxStyle.DefaultButton1;
            }
            else if ((Options & MsgBoxStyle.DefaultButton2) != 0)
            {
                // Reached whenever bit 256 is set, including when 512 is set as well.
                Values.DefaultButton = MsgBoxStyle.DefaultButton2;
            }
            else if ((Options & MsgBoxStyle.DefaultButton3) != 0)
            {
                Values.DefaultButton = MsgBoxStyle.DefaultButton3;
            }
            else
            {
                Values.DoesHaveItDefaultButton = false;
            }

            // The MsgBoxRight bit alone sets RightToLeft but not RightToLeftLayout.
            Values.RightToLeft = (Options & MsgBoxStyle.MsgBoxRight) != 0;
            // MsgBoxRtlReading sets both flags, whatever MsgBoxRight was.
            if ((Options & MsgBoxStyle.MsgBoxRtlReading) != 0)
            {
                Values.RightToLeft = true;
                Values.RightToLeftLayout = true;
            }

            Values.Help = (Options & MsgBoxStyle.MsgBoxHelp) != 0;
            Values.SystemModal = (Options & MsgBoxStyle.SystemModal) != 0;
            // ApplicationModal is 0: a dialog is application-modal unless it is system-modal.
            Values.ApplicationModal = (Options & MsgBoxStyle.SystemModal) == 0;
            // The unsplit value is kept so callers can still test bits not extracted above.
            Values.BaseStyle = Options;
            return Values;
        }

        /// <summary>
        /// Returns the control's position relative to its nearest Form ancestor by summing the Left
        /// and Top of every ancestor between them. Example: a button at (5, 10) inside a panel at
        /// (20, 30) on a form gives (25, 40).
        /// </summary>
        public static Point GetActualLocation(Control Control)
        {
            Form ParentForm = null;
            Point Error = new Point();
            Point Location = new Point(Control.Left, Control.Top);
            // Each pass walks up one parent, and the loop ends once Parent is null.
            while ((Control = Control.Parent) != null)
            {
                ParentForm = Control as Form;
                if (ParentForm != null)
                {
                    // The form's own Left and Top are not added, so the result is in the form's
                    // client coordinates.
                    return Location;
                }
                Location.Y += Control.Top;
                Location.X += Control.Left;
            }
            // When no ancestor is a Form, the sums are discarded and (0, 0) is returned.
            return Error;
        }

        /// <summary>
        /// Moves the control up its ancestor chain onto its Form, adding each non-form ancestor's
        /// Left and Top to its own. Its on-screen place stays the same, and it is brought to the
        /// front. Example: a button at (5, 10) in a panel at (20, 30) ends as a child of the form
        /// at (25, 40).
        /// </summary>
        public static void SetActualLocation(Control Control)
        {
            Form ParentForm = null;
            Control Origin = Control;
            while ((Control = Control.Parent) != null)
            {
                ParentForm = Control as Form;
                if (ParentForm != null)
                {
                    // BringToFront places the control on top of the form's other children, which
                    // may now overlap it.
                    Origin.Parent = ParentForm;
                    Origin.BringToFront();
                }
                else
                {
                    // On the first pass Control is already Origin's parent, so only the offset
                    // changes. Later passes re-parent Origin one level higher.
                    Origin.Top += Control.Top;
                    Origin.Left += Control.Left;
                    Origin.Parent = Control;
                }
            }
        }

        /// <summary>
        /// Returns a new, unparented Control that only carries the form-relative location and the
        /// size of the given control. The caller owns it.
        /// </summary>
        public static Control GetActualLocationAsControl(Control Control)
        {
            Control ReturnValue = new Control();
            ReturnValue.Location = GetActualLocation(Control);
            ReturnValue.Size = Control.Size;
            return ReturnValue;
        }

        /// <summary>
        /// Returns the nearest Form ancestor, not the control itself even if it is a Form, or null
        /// when there is none.
        /// </summary>
        public static Form GetParentForm(Control Control)
        {
            Form ParentForm = null;
            while ((Control = Control.Parent) != null)
            {
                ParentForm = Control as Form;
                if (ParentForm != null)
                {
                    return ParentForm;
                }
            }
            return null;
        }

        /// <summary>
        /// Places the control so that its right edge is Right pixels from the parent's right edge.
        /// Example: parent width 200, control width 50, Right 10 gives Left 140. The control must
        /// have a parent.
        /// </summary>
        public static void SetRight(Control Control, int Right)
        {
            Control.Left = Control.Parent.Width - Control.Width - Right;
        }

        /// <summary>
        /// The inverse of SetRight. With the example above, 200 − (140 + 50) = 10.
        /// </summary>
        public static int GetRight(Control Control)
        {
            return Control.Parent.Width - Control.Right;
        }

        public static Color VistaBlue
        {
            get
            {
                return Color.FromArgb(255, 0, 75, 153);
            }
        }

        public static Color DarkVistaBlue
        {
            get
            {
                return Color.FromArgb(255, 21, 28, 85);
            }
        }

        public static Color LightVistaBlue
        {
            get
            {
                return Color.FromArgb(255, 7, 74, 229);
            }
        }

        /// <summary>
        /// GetAeroAreaColor returns this colour or ActiveBasicThemeColor when IsBasicTheme is true.
        /// </summary>
        public static Color DeactiveBasicThemeColor
        {
            get
            {
                return Color.FromArgb(255, 215, 228, 242);
            }
        }

        public static Color ActiveBasicThemeColor
        {
            get
            {
                return Color.FromArgb(255, 185, 209, 234);
            }
        }

        /// <summary>
        /// True on Windows versions whose major version number is 6 or higher.
        /// </summary>
        public static bool AeroSupport
        {
            get
            {
                return Environment.OSVersion.Version.Major >= 6;
            }
        }

        /// <summary>
        /// Chooses a caption-area colour in order of precedence: AeroColor when AeroEnabled, then
        /// the two fixed basic-theme colours when AeroSupport and IsBasicTheme hold, and otherwise
        /// the system active or inactive caption colour picked by Focused.
        /// </summary>
        public static Color GetAeroAreaColor(bool Focused, bool AeroEnabled = false, Color AeroColor = new Color())
        {
            // Only the default Color value, as when the argument is omitted, becomes Black. A
            // colour built with Color.FromArgb(0, 0, 0, 0) does not compare equal to it.
            if (AeroColor == new Color())
            {
                AeroColor = Color.Black;
            }
            if (AeroEnabled)
            {
                return AeroColor;
            }
            if (AeroSupport && IsBasicTheme)
            {
                if (Focused)
                {
                    return ActiveBasicThemeColor;
                }
                else
                {
                    return DeactiveBasicThemeColor;
                }
            }
            if (Focused)
            {
                return SystemColors.ActiveCaption;
            }
            else
            {
                return SystemColors.InactiveCaption;
            }
        }

        /// <summary>
        /// True only on major version 6 or higher, when the current theme file is named "aero" (any
        /// extension) and its folder is also named "aero". Both name checks ignore case through
        /// ToLower.
        /// </summary>
        public static bool IsBasicTheme
        {
            get
            {
                FileInfo Info;
                ThemeInfo Theme = ThemeInfo.CurrentTheme;
                if (Theme.FileName != null && AeroSupport)
                {
                    Info = new FileInfo(Theme.FileName);
                    // Either name differing makes the result false.
                    if (Path.GetFileNameWithoutExtension(Info.Name).ToLower() != "aero" || Info.Directory.Name.ToLower() != "aero")
                    {
                        return false;
                    }
                    else
                    {
                        return true;
                    }
                }
                else
                {
                    return false;
                }
            }
        }

        /// <summary>
        /// Builds the flags from the label's own alignment, direction, text and mnemonic settings.
        /// </summary>
        public static TextFormatFlags GetTextFormatFlags(Label Label)
        {
            return GetTextFormatFlags(Label.TextAlign, Label.RightToLeft, Label.Text, Label.UseMnemonic);
        }

        /// <summary>
        /// Maps a ContentAlignment to TextRenderer flags, then adds SingleLine, RightToLeft and
        /// NoPrefix as the text and options call for. Example: MiddleRight with RightToLeft.No, the
        /// text "OK" and UseMnemonic false gives Right | VerticalCenter | SingleLine | NoPrefix. An
        /// alignment outside the nine listed adds no alignment flags.
        /// </summary>
        public static TextFormatFlags GetTextFormatFlags(ContentAlignment TextAlign, RightToLeft RightToLeft = RightToLeft.No, string Text = "", bool UseMnemonic = false)
        {
            TextFormatFlags ToReturn = default(TextFormatFlags);
            if (TextAlign == ContentAlignment.BottomCenter)
            {
                ToReturn = TextFormatFlags.Bottom | TextFormatFlags.HorizontalCenter;
            }
            else if (TextAlign == ContentAlignment.BottomLeft)
            {
                ToReturn = TextFormatFlags.Bottom;
            }
            else if (TextAlign == ContentAlignment.BottomRight)
            {
                ToReturn = TextFormatFlags.Bottom;
                ToReturn |= TextFormatFlags.Right;
            }
            else if (TextAlign == ContentAlignment.MiddleCenter)
            {
                ToReturn = TextFormatFlags.HorizontalCenter;
                ToReturn |= TextFormatFlags.VerticalCenter;
            }
            else if (TextAlign == ContentAlignment.MiddleLeft)
            {
                ToReturn = TextFormatFlags.VerticalCenter;
            }
            else if (TextAlign == ContentAlignment.MiddleRight)
            {
                ToReturn = TextFormatFlags.Right;
                ToReturn |= TextFormatFlags.VerticalCenter;
            }
            else if (TextAlign == ContentAlignment.TopCenter)
            {
                ToReturn = TextFormatFlags.HorizontalCenter;
            }
            else if (TextAlign == ContentAlignment.TopLeft)
            {
                // Top and Left are both zero among TextFormatFlags, so TopLeft needs no bits.
                ToReturn = TextFormatFlags.Default;
            }
            else if (TextAlign == ContentAlignment.TopRight)
            {
                ToReturn = TextFormatFlags.Right;
            }

            // Only "\r\n" counts as a line break, so text with a lone "\n" is still drawn on a
            // single line. Text must not be null.
            if (!Text.Contains("\r\n"))
            {
                ToReturn |= TextFormatFlags.SingleLine;
            }
            if (RightToLeft == RightToLeft.Yes)
            {
                ToReturn |= TextFormatFlags.RightToLeft;
            }
            // NoPrefix makes '&' draw as a literal character instead of underlining the next one.
            if (!UseMnemonic)
            {
                ToReturn |= TextFormatFlags.NoPrefix;
            }
            return ToReturn;
        }

        /// <summary>
        /// Mirrors an alignment horizontally. The three Center values map to themselves through the
        /// default branch.
        /// </summary>
        public static ContentAlignment ReverseContentAlign(ContentAlignment ContentAlign)
        {
            switch (ContentAlign)
            {
                case ContentAlignment.BottomLeft:
                    {
                        return ContentAlignment.BottomRight;
                    }
                case ContentAlignment.BottomRight:
                    {
                        return ContentAlignment.BottomLeft;
                    }
                case ContentAlignment.MiddleLeft:
                    {
                        return ContentAlignment.MiddleRight;
                    }
                case ContentAlignment.MiddleRight:
                    {
                        return ContentAlignment.MiddleLeft;
                    }
                case ContentAlignment.TopLeft:
                    {
                        return ContentAlignment.TopRight;
                    }
                case ContentAlignment.TopRight:
                    {
                        return ContentAlignment.TopLeft;
                    }
                default:
                    {
                        return ContentAlign;
                    }
            }
        }

        /// <summary>
        /// Draws Text with the position and flags from GetRTLTextOptions, over a transparent
        /// background, in the given ForeColor.
        /// </summary>
        public static void DrawRTLText(Graphics Graphics, Control Parent, string Text, Color ForeColor, Font Font, ContentAlignment TextAlign, Point Location, RightToLeft RightToLeft, bool UseMnemonic)
        {
            TextOptions Options = GetRTLTextOptions(Graphics, Parent, Text, Font, TextAlign, Location, RightToLeft, UseMnemonic);
            TextRenderer.DrawText(Graphics, Text, Font, Options.Bounds, ForeColor, Color.Transparent, Options.Flags);
        }

        /// <summary>
        /// Measures the text and mirrors its left edge within Parent when Parent is right-to-left.
        /// Alignment is reversed only when the RightToLeft argument is Yes. Example: Parent width
        /// 300 and right-to-left, Location.X 20, measured width 100 give Left 300 − 20 − 100 = 180.
        /// </summary>
        public static TextOptions GetRTLTextOptions(Graphics Graphics, Control Parent, string Text, Font Font, ContentAlignment TextAlign, Point Location, RightToLeft RightToLeft, bool UseMnemonic, Color ForeColor = new Color())
        {
            // A default Color argument stands for Black, as in GetAeroAreaColor.
            if (ForeColor == new Color())
            {
                ForeColor = Color.Black;
            }
            Size Size = TextRenderer.MeasureText(Graphics, Text, Font);
            int Left = GetLeftForRTL(Parent, Location.X, Size.Width);
            return new TextOptions()
            {
                Graphics = Graphics,
                Text = Text,
                Font = Font,
                Flags = GetTextFormatFlags(RightToLeft == RightToLeft.Yes ? ReverseContentAlign(TextAlign) : TextAlign, RightToLeft, Text, UseMnemonic),
                Bounds = new Rectangle(Left, Location.Y, Size.Width, Size.Height),
                ForeColor = ForeColor
            };
        }

        /// <summary>
        /// Like the overload above, but the bounds come from the label's own size rather than from
        /// measuring its text. Graphics may be left null, and is copied as given.
        /// </summary>
        public static TextOptions GetRTLTextOptions(Label Label, Graphics Graphics = null)
        {
            Control Parent = Label.Parent;
            int Left = GetLeftForRTL(Parent, Label.Location.X, Label.Width);
            return new TextOptions()
            {
                Graphics = Graphics,
                Text = Label.Text,
                Font = Label.Font,
                Flags = GetTextFormatFlags(Label.RightToLeft == RightToLeft.Yes ? ReverseContentAlign(Label.TextAlign) : Label.TextAlign, Label.RightToLeft, Label.Text, Label.UseMnemonic),
                Bounds = new Rectangle(Left, Label.Location.Y, Label.Width, Label.Height),
                ForeColor = Label.ForeColor
            };
        }

        /// <summary>
        /// Mirrors the control's Left within its parent's width when the control itself is
        /// right-to-left. Example: parent width 300, Left 20, Width 100 gives 180.
        /// </summary>
        public static int GetLeftForRTL(Control Control)
        {
            if (Control.RightToLeft == RightToLeft.Yes)
            {
                return Control.Parent.Width - Control.Left - Control.Width;
            }
            return Control.Left;
        }

        public static Point GetRTLLocation(Control Control)
        {
            Point Ret = new Point(Control.Left, Control.Top);
            if (Control.RightToLeft == RightToLeft.Yes)
            {
                Ret.X = GetLeftForRTL(Control);
            }
            return Ret;
        }

        /// <summary>
        /// The same mirroring as plain arithmetic, for callers that already know the widths and the
        /// direction.
        /// </summary>
        public static int GetLeftForRTL(int ParentWidth, int OriginalLeft, int Width, bool IsRTL)
        {
            if (IsRTL)
            {
                return ParentWidth - OriginalLeft - Width;
            }
            return OriginalLeft;
        }

        /// <summary>
        /// Mirrors OriginalLeft when Parent is right-to-left, so Width is the width of the item
        /// being placed, not of Parent.
        /// </summary>
        public static int GetLeftForRTL(Control Parent, int OriginalLeft, int Width)
        {
            if (Parent.RightToLeft == RightToLeft.Yes)
            {
                return Parent.Width - OriginalLeft - Width;
            }
            return OriginalLeft;
        }

        /// <summary>
        /// Returns Gradient itself when RightToLeft is No; for Yes and Inherit it returns a new
        /// brush with the two end colours swapped.
        /// </summary>
        public static LinearGradientBrush GetGradientForRTL(LinearGradientBrush Gradient, RightToLeft RightToLeft, LinearGradientMode Mode)
        {
            if (RightToLeft == RightToLeft.No)
            {
                return Gradient;
            }
            // Only the rectangle, the two end colours and Mode carry over to the new brush, and
            // the caller then owns it as well as the original.
            return new LinearGradientBrush(Gradient.Rectangle, Gradient.LinearColors[1], Gradient.LinearColors[0], Mode);
        }
    }

    /// <summary>
    /// Groups the inputs that TextRenderer drawing needs, as produced by the GetRTLTextOptions
    /// overloads. Bounds is a struct, so reading and changing it alters only the copy.
    /// </summary>
    public class TextOptions
    {
        private TextFormatFlags _Flags;

        private Graphics _Graphics;

        private string _Text;

        private Font _Font;

        private Color _ForeColor;

        private Rectangle _Bounds;

        public TextFormatFlags Flags
        {
            get
            {
                return _Flags;
            }
            set
            {
                _Flags = value;
            }
        }

        public Graphics Graphics
        {
            get
            {
                return _Graphics;
            }
            set
            {
                _Graphics = value;
            }
        }

        public string Text
        {
            get
            {
                return _Text;
            }
            set
            {
                _Text = value;
            }
        }

        public Font Font
        {
            get
            {
                return _Font;
            }
            set
            {
                _Font = value;
            }
        }

        public Color ForeColor
        {
            get
            {
                return _ForeColor;
            }
            set
            {
                _ForeColor = value;
            }
        }

        public Rectangle Bounds
        {
            get
            {
                return _Bounds;
            }
            set
            {
                _Bounds = value;
            }
        }
    }
}

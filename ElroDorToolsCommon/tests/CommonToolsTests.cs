/*
 * Exercises the static helpers of CommonTools on small bitmaps and mostly unshown controls, each
 * test building its own controls so none depends on another's state. The groups covered are these:
 * copying an image as disabled; reading and writing a member by name, including from a worker
 * thread; splitting a MsgBoxStyle into its parts; placing a nested control relative to its form;
 * and turning alignments into TextFormatFlags. The right-to-left tests mirror text boxes, lefts
 * and gradients against the parent's width, so their expected numbers are sums such as width minus
 * left minus size.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Xunit;
using static ElroDor.Tools.Common.CommonTools;

namespace ElroDor.Tools.Common.Tests
{
    public class CommonToolsTests
    {
        [Fact]
        public void GetDisabledImageGivesANewBitmapOfTheSameSize()
        {
            // A red 12 by 8 bitmap; the disabled copy must be a Bitmap of the same size whose
            // middle pixel is no longer plain red.
            using (Bitmap Image = new Bitmap(12, 8))
            {
                using (Graphics g = Graphics.FromImage(Image))
                    g.Clear(Color.Red);
                Bitmap Disabled = Assert.IsType<Bitmap>(GetDisabledImage(Image));
                Assert.Equal(Image.Size, Disabled.Size);
                Assert.NotEqual(Color.Red.ToArgb(), Disabled.GetPixel(5, 5).ToArgb());
            }
        }

        [Fact]
        public void StringMemberReadsAndWritesAMemberByName()
        {
            Label Label = new Label { Text = "before" };
            // Value reads Label.Text by name, and writing Value sets Label.Text the same way.
            StringMember<string> Member = new StringMember<string> { ParentClass = Label, MemberName = "Text" };
            Assert.Equal("before", Member.Value);
            Member.Value = "after";
            Assert.Equal("after", Label.Text);
        }

        [Fact]
        public void StringMemberOfAnotherTypeOrAMissingMemberSaysSo()
        {
            Label Label = new Label { Text = "text" };
            // Reading a string member as Point fails with an InvalidCastException naming Point; a
            // member that does not exist fails on write with MissingMemberException naming
            // Label.Nothing.
            InvalidCastException Cast = Assert.Throws<InvalidCastException>(() => new StringMember<Point> { ParentClass = Label, MemberName = "Text" }.Value);
            Assert.Equal("The type of member (It got from MemberName) must be a Point.", Cast.Message);
            StringMember<int> Missing = new StringMember<int> { ParentClass = Label, MemberName = "Nothing" };
            MissingMemberException Absent = Assert.Throws<MissingMemberException>(() => Missing.Value = 1);
            Assert.Contains("Label.Nothing", Absent.Message);
        }

        [Fact]
        public void StringMemberWritesToAControlFromAnotherThreadThroughInvoke()
        {
            using (Form Form = new Form())
            {
                // Reading Handle creates the form's window on this thread, which Control.Invoke
                // needs. The worker then sets Text, and the TextChanged handler records which
                // thread ran the change.
                IntPtr Created = Form.Handle;
                int WrittenOn = 0;
                Form.TextChanged += (s, e) => WrittenOn = Thread.CurrentThread.ManagedThreadId;
                Thread Worker = new Thread(() => new StringMember<string> { ParentClass = Form, MemberName = "Text" }.Value = "from worker");
                Worker.Start();
                // Control.Invoke blocks the worker until this thread handles the call, so messages
                // must be pumped here until the worker ends, or the two would wait on each other.
                while (Worker.IsAlive)
                    Application.DoEvents();
                Assert.Equal("from worker", Form.Text);
                // The change must have run on the test thread, not on the worker.
                Assert.Equal(Thread.CurrentThread.ManagedThreadId, WrittenOn);
            }
        }

        [Fact]
        public void ExtractOptionsOfMsgBoxStyleSplitsTheFlags()
        {
            // Sets one flag from each group: icon, buttons, default button, right-to-left reading,
            // help and system modality.
            MsgBoxStyle Style = MsgBoxStyle.Exclamation | MsgBoxStyle.RetryCancel | MsgBoxStyle.DefaultButton2 | MsgBoxStyle.MsgBoxRtlReading | MsgBoxStyle.MsgBoxHelp | MsgBoxStyle.SystemModal;
            CommonTools.DialogOptions Options = new CommonTools().ExtractOptionsOfMsgBoxStyle(Style);
            Assert.Equal(MsgBoxStyle.Exclamation, Options.Icon);
            Assert.Equal(MsgBoxStyle.RetryCancel, Options.Buttons);
            Assert.Equal(MsgBoxStyle.DefaultButton2, Options.DefaultButton);
            Assert.True(Options.DoesHaveItDefaultButton);
            Assert.True(Options.RightToLeft && Options.RightToLeftLayout && Options.Help && Options.SystemModal);
            // With SystemModal set ApplicationModal is false, and BaseStyle keeps the whole value
            // passed in.
            Assert.False(Options.ApplicationModal);
            Assert.Equal(Style, Options.BaseStyle);
        }

        /// <summary>
        /// Each row gives a style and the icon, buttons and default button it should split into.
        /// DefaultButton1 and ApplicationModal are the zero values of MsgBoxStyle, so they apply
        /// when no flag of their group is set; OkCancel alone has no icon and reads 0.
        /// </summary>
        [Theory]
        [InlineData(MsgBoxStyle.Critical | MsgBoxStyle.YesNoCancel | MsgBoxStyle.DefaultButton3, MsgBoxStyle.Critical, MsgBoxStyle.YesNoCancel, MsgBoxStyle.DefaultButton3)]
        [InlineData(MsgBoxStyle.Question | MsgBoxStyle.AbortRetryIgnore | MsgBoxStyle.MsgBoxRight, MsgBoxStyle.Question, MsgBoxStyle.AbortRetryIgnore, MsgBoxStyle.DefaultButton1)]
        [InlineData(MsgBoxStyle.Information | MsgBoxStyle.YesNo, MsgBoxStyle.Information, MsgBoxStyle.YesNo, MsgBoxStyle.DefaultButton1)]
        [InlineData(MsgBoxStyle.OkCancel, (MsgBoxStyle)0, MsgBoxStyle.OkCancel, MsgBoxStyle.DefaultButton1)]
        public void ExtractOptionsOfMsgBoxStyleMatchesEachIconAndButtons(MsgBoxStyle Style, MsgBoxStyle Icon, MsgBoxStyle Buttons, MsgBoxStyle DefaultButton)
        {
            CommonTools.DialogOptions Options = new CommonTools().ExtractOptionsOfMsgBoxStyle(Style);
            Assert.Equal(Icon, Options.Icon);
            Assert.Equal(Buttons, Options.Buttons);
            Assert.Equal(DefaultButton, Options.DefaultButton);
            // DoesHaveItDefaultButton is expected to be true even when only the implied
            // DefaultButton1 applies. MsgBoxRight sets RightToLeft but never RightToLeftLayout in
            // these rows.
            Assert.True(Options.DoesHaveItDefaultButton);
            Assert.True(Options.ApplicationModal);
            Assert.Equal((Style & MsgBoxStyle.MsgBoxRight) != 0, Options.RightToLeft);
            Assert.False(Options.RightToLeftLayout);
        }

        /// <summary>
        /// Builds an unshown form holding Outer at (10, 20), which holds Middle at (3, 4), which
        /// holds Inner at (5, 7). Inner's place on the form is therefore (10 + 3 + 5, 20 + 4 + 7) =
        /// (18, 31).
        /// </summary>
        private static Form Nested(out Panel Outer, out Button Inner)
        {
            Form Form = new Form();
            Outer = new Panel { Location = new Point(10, 20), Size = new Size(200, 200) };
            Panel Middle = new Panel { Location = new Point(3, 4), Size = new Size(100, 100) };
            Inner = new Button { Location = new Point(5, 7), Size = new Size(30, 20) };
            Middle.Controls.Add(Inner);
            Outer.Controls.Add(Middle);
            Form.Controls.Add(Outer);
            return Form;
        }

        [Fact]
        public void GetActualLocationAddsEachContainerUpToTheForm()
        {
            using (Form Form = Nested(out Panel Outer, out Button Inner))
            {
                Assert.Equal(new Point(18, 31), GetActualLocation(Inner));
                // With Outer detached, the chain of parents no longer reaches a form, and the
                // location reads as Point.Empty.
                Outer.Parent = null;
                Assert.Equal(Point.Empty, GetActualLocation(Inner));
            }
        }

        [Fact]
        public void SetActualLocationMovesTheControlOntoTheFormWhereItWas()
        {
            using (Form Form = Nested(out Panel Outer, out Button Inner))
            {
                // Inner is expected to move onto the form at (18, 31), where it appeared, and to
                // sit at child index 0, the front of the z-order.
                SetActualLocation(Inner);
                Assert.Same(Form, Inner.Parent);
                Assert.Equal(new Point(18, 31), Inner.Location);
                Assert.Equal(0, Form.Controls.GetChildIndex(Inner));
            }
        }

        [Fact]
        public void GetActualLocationAsControlCarriesPlaceAndSize()
        {
            // The copy is a new control with no parent, carrying Inner's size at its form
            // location; it is disposed here by the using, as nothing else holds it.
            using (Form Form = Nested(out Panel Outer, out Button Inner))
            using (Control Copy = GetActualLocationAsControl(Inner))
            {
                Assert.Equal(new Rectangle(18, 31, 30, 20), Copy.Bounds);
                Assert.Null(Copy.Parent);
            }
        }

        [Fact]
        public void GetParentFormFindsTheFormOrNull()
        {
            using (Form Form = Nested(out Panel Outer, out Button Inner))
            {
                // The form is found through both panels; once Outer is detached, the search ends
                // without a form and gives null.
                Assert.Same(Form, GetParentForm(Inner));
                Outer.Parent = null;
                Assert.Null(GetParentForm(Inner));
            }
        }

        [Fact]
        public void SetRightAndGetRightMeasureFromTheParentsRightEdge()
        {
            // Right is measured from the parent's right edge: 300 - 100 - 20 = 180 for Left, and
            // GetRight reads 20 back.
            Panel Parent = new Panel { Width = 300 };
            Button Child = new Button { Width = 100, Parent = Parent };
            SetRight(Child, 20);
            Assert.Equal(180, Child.Left);
            Assert.Equal(20, GetRight(Child));
        }

        /// <summary>
        /// Each of the nine alignments maps to its horizontal and vertical flags (TopLeft to
        /// Default, which is 0), and every row expects SingleLine and NoPrefix added when only an
        /// alignment is given.
        /// </summary>
        [Theory]
        [InlineData(ContentAlignment.TopLeft, TextFormatFlags.Default)]
        [InlineData(ContentAlignment.TopCenter, TextFormatFlags.HorizontalCenter)]
        [InlineData(ContentAlignment.TopRight, TextFormatFlags.Right)]
        [InlineData(ContentAlignment.MiddleLeft, TextFormatFlags.VerticalCenter)]
        [InlineData(ContentAlignment.MiddleCenter, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter)]
        [InlineData(ContentAlignment.MiddleRight, TextFormatFlags.Right | TextFormatFlags.VerticalCenter)]
        [InlineData(ContentAlignment.BottomLeft, TextFormatFlags.Bottom)]
        [InlineData(ContentAlignment.BottomCenter, TextFormatFlags.Bottom | TextFormatFlags.HorizontalCenter)]
        [InlineData(ContentAlignment.BottomRight, TextFormatFlags.Bottom | TextFormatFlags.Right)]
        public void GetTextFormatFlagsFollowsTheAlignment(ContentAlignment Align, TextFormatFlags Expected)
        {
            Assert.Equal(Expected | TextFormatFlags.SingleLine | TextFormatFlags.NoPrefix, GetTextFormatFlags(Align));
        }

        [Fact]
        public void GetTextFormatFlagsOfALabelTakesItsLinesDirectionAndMnemonic()
        {
            // Text with a line break drops SingleLine, RightToLeft.Yes adds RightToLeft, and
            // UseMnemonic true drops NoPrefix. The call that takes only an alignment, a direction
            // and "a\nb" is still expected to include SingleLine.
            Label Label = new Label { TextAlign = ContentAlignment.MiddleRight, RightToLeft = RightToLeft.Yes, Text = "a\r\nb", UseMnemonic = true };
            Assert.Equal(TextFormatFlags.Right | TextFormatFlags.VerticalCenter | TextFormatFlags.RightToLeft, GetTextFormatFlags(Label));
            Assert.True((GetTextFormatFlags(ContentAlignment.TopLeft, RightToLeft.Inherit, "a\nb") & TextFormatFlags.SingleLine) != 0);
        }

        /// <summary>
        /// Left and right swap within the same row, and the centre column stays as it is.
        /// </summary>
        [Theory]
        [InlineData(ContentAlignment.TopLeft, ContentAlignment.TopRight)]
        [InlineData(ContentAlignment.MiddleRight, ContentAlignment.MiddleLeft)]
        [InlineData(ContentAlignment.BottomLeft, ContentAlignment.BottomRight)]
        [InlineData(ContentAlignment.BottomRight, ContentAlignment.BottomLeft)]
        [InlineData(ContentAlignment.TopRight, ContentAlignment.TopLeft)]
        [InlineData(ContentAlignment.MiddleLeft, ContentAlignment.MiddleRight)]
        [InlineData(ContentAlignment.MiddleCenter, ContentAlignment.MiddleCenter)]
        public void ReverseContentAlignSwapsLeftAndRight(ContentAlignment Align, ContentAlignment Reversed)
        {
            Assert.Equal(Reversed, ReverseContentAlign(Align));
        }

        [Fact]
        public void GetRTLTextOptionsMirrorsTheMeasuredTextInARightToLeftParent()
        {
            // Text at x 50 in a 300-wide right-to-left parent is mirrored: its box starts at 300 -
            // 50 - measured width, keeps y 10 and the measured size. TopLeft becomes Right with
            // RightToLeft added, and with no colour given the fore colour is black.
            Panel Parent = new Panel { Width = 300, RightToLeft = RightToLeft.Yes };
            using (Bitmap Surface = new Bitmap(300, 50))
            using (Graphics g = Graphics.FromImage(Surface))
            using (Font Font = new Font(FontFamily.GenericSansSerif, 10))
            {
                Size Size = TextRenderer.MeasureText(g, "Hello", Font);
                TextOptions Options = GetRTLTextOptions(g, Parent, "Hello", Font, ContentAlignment.TopLeft, new Point(50, 10), RightToLeft.Yes, false);
                Assert.Equal(new Rectangle(300 - 50 - Size.Width, 10, Size.Width, Size.Height), Options.Bounds);
                Assert.Equal(TextFormatFlags.Right | TextFormatFlags.SingleLine | TextFormatFlags.RightToLeft | TextFormatFlags.NoPrefix, Options.Flags);
                Assert.Equal(Color.Black, Options.ForeColor);
                Assert.Same(g, Options.Graphics);
            }
        }

        [Fact]
        public void GetRTLTextOptionsOfALabelUsesItsOwnBounds()
        {
            Panel Parent = new Panel { Width = 300, RightToLeft = RightToLeft.Yes };
            // The label's own bounds are mirrored in its parent: 300 - 40 - 100 = 160. MiddleLeft
            // becomes Right with VerticalCenter, Blue is kept, no Graphics is set, and NoPrefix is
            // absent because a Label's UseMnemonic is true by default.
            Label Label = new Label { Location = new Point(40, 5), Size = new Size(100, 20), Text = "Hi", ForeColor = Color.Blue, TextAlign = ContentAlignment.MiddleLeft, Parent = Parent };
            TextOptions Options = GetRTLTextOptions(Label);
            Assert.Equal(new Rectangle(160, 5, 100, 20), Options.Bounds);
            Assert.Equal(TextFormatFlags.Right | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.RightToLeft, Options.Flags);
            Assert.Equal(Color.Blue, Options.ForeColor);
            Assert.Null(Options.Graphics);
        }

        [Fact]
        public void DrawRTLTextDrawsAtTheMirroredPlace()
        {
            Panel Parent = new Panel { Width = 300, RightToLeft = RightToLeft.Yes };
            using (Bitmap Surface = new Bitmap(300, 40))
            using (Graphics g = Graphics.FromImage(Surface))
            using (Font Font = new Font(FontFamily.GenericSansSerif, 12))
            {
                g.Clear(Color.White);
                // Draws black "WWW" at x 10 on white, mirrored in the 300-wide parent, then scans
                // every pixel for the leftmost and rightmost dark ones.
                DrawRTLText(g, Parent, "WWW", Color.Black, Font, ContentAlignment.TopLeft, new Point(10, 5), RightToLeft.Yes, false);
                int Left = 300, Right = 0;
                for (int x = 0; x < 300; x++)
                    for (int y = 0; y < 40; y++)
                        if (Surface.GetPixel(x, y).R < 128)
                        {
                            Left = Math.Min(Left, x);
                            Right = Math.Max(Right, x);
                        }
                // The ink must end between 250 and 290 and begin past 150, placing it near the
                // right edge instead of near x 10.
                Assert.True(Right > 250 && Right < 290 && Left > 150, Left + ".." + Right);
            }
        }

        [Fact]
        public void GetLeftForRTLAndGetRTLLocationMirrorOnlyRightToLeft()
        {
            // In a left-to-right parent Left stays 50; after RightToLeft.Yes it becomes 300 - 50 -
            // 100 = 150. The overload with an explicit width and flag gives the same sum without a
            // control.
            Panel Parent = new Panel { Width = 300 };
            Button Child = new Button { Location = new Point(50, 9), Width = 100, Parent = Parent };
            Assert.Equal(50, GetLeftForRTL(Child));
            Assert.Equal(new Point(50, 9), GetRTLLocation(Child));
            Assert.Equal(50, GetLeftForRTL(Parent, 50, 100));
            Parent.RightToLeft = RightToLeft.Yes;
            Assert.Equal(150, GetLeftForRTL(Child));
            Assert.Equal(new Point(150, 9), GetRTLLocation(Child));
            Assert.Equal(150, GetLeftForRTL(Parent, 50, 100));
            Assert.Equal(150, GetLeftForRTL(300, 50, 100, true));
            Assert.Equal(50, GetLeftForRTL(300, 50, 100, false));
        }

        [Fact]
        public void GetGradientForRTLSwapsTheColoursOnANewBrush()
        {
            // With RightToLeft.No the same brush comes back. With RightToLeft.Yes a new brush
            // comes back with red and blue swapped, and the caller owns and disposes it.
            using (LinearGradientBrush Brush = new LinearGradientBrush(new Rectangle(0, 0, 10, 10), Color.Red, Color.Blue, LinearGradientMode.Horizontal))
            {
                Assert.Same(Brush, GetGradientForRTL(Brush, RightToLeft.No, LinearGradientMode.Horizontal));
                using (LinearGradientBrush Mirrored = GetGradientForRTL(Brush, RightToLeft.Yes, LinearGradientMode.Horizontal))
                {
                    Assert.NotSame(Brush, Mirrored);
                    Assert.Equal(Color.Blue.ToArgb(), Mirrored.LinearColors[0].ToArgb());
                    Assert.Equal(Color.Red.ToArgb(), Mirrored.LinearColors[1].ToArgb());
                }
            }
        }
    }
}

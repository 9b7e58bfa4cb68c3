/*
 * Drives each method of Animation against real WinForms controls or plain objects. The tests check
 * the values each method ends on, the steps it writes, and the threads or timers it returns. Timer
 * and thread animations are awaited with PumpUntil, which keeps this thread handling window
 * messages so that timer ticks and work sent to the UI thread can run while the test waits.
 * Recorder captures every write to an integer member and can fake an outside change at one value,
 * which the restart tests use to see how an animation reacts. Shown and Filled build the forms and
 * bitmaps the tests share.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using Xunit;
using Timer = System.Windows.Forms.Timer;

namespace ElroDor.Tools.AnimationMaker.Tests
{
    /// <summary>
    /// Each animation on real controls, with messages pumped while it runs.
    /// </summary>
    public class AnimationTests
    {
        /// <summary>
        /// Checks Condition, and between checks calls Application.DoEvents and sleeps 2 ms, so
        /// queued messages such as timer ticks get handled without spinning; returns true as soon
        /// as Condition holds, or false once more than Timeout milliseconds (10 s by default) have
        /// passed.
        /// </summary>
        private static bool PumpUntil(Func<bool> Condition, int Timeout = 10000)
        {
            Stopwatch Watch = Stopwatch.StartNew();
            while (!Condition())
            {
                if (Watch.ElapsedMilliseconds > Timeout)
                    return false;
                Application.DoEvents();
                Thread.Sleep(2);
            }
            return true;
        }

        /// <summary>
        /// An integer member that records each value written to it. Written with JumpAt, it then
        /// holds JumpTo instead, as if something else had changed it.
        /// </summary>
        public class Recorder
        {
            public List<int> Writes = new List<int>();
            public int JumpAt = -1;
            public int JumpTo;
            private int _Value;

            public int Value
            {
                get
                {
                    return _Value;
                }
                set
                {
                    Writes.Add(value);
                    // Writes always records the value as written, but writing JumpAt stores JumpTo
                    // instead. For example, with JumpAt 10 and JumpTo 100, writing 10 adds 10 to
                    // Writes, yet Value then reads 100.
                    _Value = value == JumpAt ? JumpTo : value;
                }
            }
        }

        /// <summary>
        /// Adds the controls to a new form and shows it, so they get window handles; the caller
        /// owns the form and disposes it.
        /// </summary>
        private static Form Shown(params Control[] Controls)
        {
            Form Form = new Form();
            Form.Controls.AddRange(Controls);
            Form.Show();
            return Form;
        }

        [Fact]
        public void IntegerAnimationStepsTheMemberToTheTarget()
        {
            Recorder Target = new Recorder();
            // Target 20, duration 100 ms, step 3, from 0: the writes go 3, 6, …, 18, and the step
            // that would pass 20 is expected to write 20 itself, so the last write lands exactly
            // on the target.
            new Animation().IntegerAnimation(Target, "Value", 20, 100, 3);
            Assert.Equal(new[] { 3, 6, 9, 12, 15, 18, 20 }, Target.Writes);
        }

        [Fact]
        public void BackgroundIntegerAnimationStepsTheMemberOnATimer()
        {
            Button Button = new Button { Left = 40 };
            using (Form Form = Shown(Button))
            {
                // The call is expected to return an enabled timer and leave Left at 40 for now;
                // the steps down to 10 happen on ticks, which run only while PumpUntil pumps
                // messages.
                Timer Timer = new Animation().BackgroundIntegerAnimation(Button, "Left", 10, 200, 2);
                Assert.True(Timer.Enabled);
                Assert.Equal(40, Button.Left);
                Assert.True(PumpUntil(() => Button.Left == 10));
            }
        }

        [Fact]
        public void DoubleAnimationFadesAFormsOpacity()
        {
            using (Form Form = Shown())
            {
                Form.Opacity = 0.2;
                // Opacity goes from 0.2 to 0.9 in steps of 0.01 within 200 ms; the end is compared
                // to three decimal places, not exactly.
                new Animation().DoubleAnimation(Form, "Opacity", 0.9, 200, 0.01);
                Assert.Equal(0.9, Form.Opacity, 3);
                // A step of five units of its last digit still takes the whole duration.
                Form.Opacity = 0.2;
                Stopwatch Watch = Stopwatch.StartNew();
                new Animation().DoubleAnimation(Form, "Opacity", 0.9, 400, 0.05);
                // Going from 0.2 to 0.9 by 0.05 is 14 steps; at least 300 ms of the 400 ms must
                // pass, showing the duration is still spread over the fewer steps, with slack for
                // timer coarseness.
                Assert.True(Watch.ElapsedMilliseconds >= 300, Watch.ElapsedMilliseconds.ToString());
                Assert.Equal(0.9, Form.Opacity, 3);
            }
        }

        [Fact]
        public void ColorAnimationEndsOnTheTarget()
        {
            Panel Panel = new Panel { BackColor = Color.FromArgb(255, 10, 200, 30) };
            using (Form Form = Shown(Panel))
            {
                // Four threads are expected, one per channel, even though alpha is 255 in both
                // colours; PumpUntil keeps the UI thread handling messages until every thread has
                // ended.
                List<Thread> Threads = new Animation().ColorAnimation(Panel, "BackColor", Color.FromArgb(255, 60, 150, 90), 100, 5);
                Assert.Equal(4, Threads.Count);
                Assert.True(PumpUntil(() => Threads.TrueForAll(t => !t.IsAlive)));
                Assert.Equal(Color.FromArgb(255, 60, 150, 90), Panel.BackColor);
            }
        }

        [Fact]
        public void BackgroundColorAnimationEndsOnTheTarget()
        {
            Panel Panel = new Panel { BackColor = Color.FromArgb(255, 10, 200, 30) };
            using (Form Form = Shown(Panel))
            {
                // Again one timer per channel; the first is expected to be disabled, and of the
                // four channels only alpha already matches (255 in both colours), while the rest
                // tick until the colour reaches the target.
                List<Timer> Timers = new Animation().BackgroundColorAnimation(Panel, "BackColor", Color.FromArgb(255, 60, 150, 90), 100, 5);
                Assert.Equal(4, Timers.Count);
                Assert.False(Timers[0].Enabled);
                Assert.True(PumpUntil(() => Panel.BackColor == Color.FromArgb(255, 60, 150, 90)));
            }
        }

        [Fact]
        public void SizeAnimationEndsOnTheTarget()
        {
            // Not a shown control's size: Mono would handle its redraw on the animation's threads.
            Box Box = new Box { Size = new Size(40, 30) };
            // Width goes 40 to 70 and Height 30 to 10 within 100 ms, on two members at once; the
            // 200 ms sleep after the target is reached checks that no late write moves the size
            // away again.
            new Animation().SizeAnimation(Box, "Size", new Size(70, 10), 100);
            Assert.True(PumpUntil(() => Box.Size == new Size(70, 10)));
            Thread.Sleep(200);
            Assert.Equal(new Size(70, 10), Box.Size);
        }

        /// <summary>
        /// Holds a Size with no handle and no redraw, so the size animation's threads can write it
        /// directly.
        /// </summary>
        public class Box
        {
            public Size Size { get; set; }
        }

        /// <summary>
        /// An 8 by 8 bitmap of one solid colour; tests sample its middle pixel (4, 4).
        /// </summary>
        private static Bitmap Filled(Color Color)
        {
            Bitmap Image = new Bitmap(8, 8);
            using (Graphics g = Graphics.FromImage(Image))
                g.Clear(Color);
            return Image;
        }

        [Fact]
        public void ImageFadeAnimationEndsOnTheTargetImage()
        {
            Bitmap Red = Filled(Color.Red), Blue = Filled(Color.Blue);
            PictureBox Picture = new PictureBox { Image = Red };
            using (Form Form = Shown(Picture))
            {
                // Fades Red into Blue over 100 ms, with alpha rising by 0.25 per frame. Once the
                // fade thread ends, one more DoEvents handles anything still queued, and then the
                // image is compared by reference.
                Thread Fade = new Animation().ImageFadeAnimation(Picture, "Image", Blue, 100, 0.25f);
                Assert.True(PumpUntil(() => !Fade.IsAlive));
                Application.DoEvents();
                Assert.Same(Blue, Picture.Image);
            }
            // A picture that holds no image fades in from a clear frame.
            PictureBox Empty = new PictureBox();
            // With the last two arguments false and no shown form, Empty.Image is expected to be
            // Blue as soon as the call returns, with no pumping.
            new Animation().ImageFadeAnimation(Empty, "Image", Blue, 100, 0.25f, false, false);
            Assert.Same(Blue, Empty.Image);
        }

        [Fact]
        public void ImageFadeAnimationWithLoadFramesFirstKeepsTheFadedFrames()
        {
            Bitmap Red = Filled(Color.Red), Blue = Filled(Color.Blue);
            PictureBox Picture = new PictureBox { Image = Red };
            Animation Animation = new Animation();
            // With LoadFramesFirst true the call only builds frames: Picture.Image stays Red and
            // frames holds four, matching a 0.25 step. The first frame is still pure red; the last
            // is mostly blue.
            Animation.ImageFadeAnimation(Picture, "Image", Blue, 100, 0.25f, true, false);
            Assert.Same(Red, Picture.Image);
            Assert.Equal(4, Animation.frames.Count);
            Color First = ((Bitmap)Animation.frames[0]).GetPixel(4, 4), Last = ((Bitmap)Animation.frames[3]).GetPixel(4, 4);
            Assert.Equal(Color.Red.ToArgb(), First.ToArgb());
            // Blue above 150 and red below 100 allow for blending instead of requiring pure blue.
            Assert.True(Last.B > 150 && Last.R < 100, Last.ToString());
        }

        [Theory]
        [InlineData(false, 101)]
        [InlineData(true, 11)]
        public void AValueChangedFromOutsideRestartsTheAnimationUnlessPlayAnimationWithAnyValue(bool PlayAnimationWithAnyValue, int NextWrite)
        {
            // Recorder turns the write of 10 into 100, as if the member had changed from outside
            // while the animation heads for 120 with its default step of 1.
            Recorder Target = new Recorder { JumpAt = 10, JumpTo = 100 };
            new Animation { PlayAnimationWithAnyValue = PlayAnimationWithAnyValue }.IntegerAnimation(Target, "Value", 120, 100);
            // By default the animation goes on from the value it reads back, so the write after 10
            // is 101; with PlayAnimationWithAnyValue it keeps its own count and writes 11. Either
            // way it must end at 120.
            Assert.Equal(NextWrite, Target.Writes[Target.Writes.IndexOf(10) + 1]);
            Assert.Equal(120, Target.Value);
        }

        [Fact]
        public void BackgroundIntegerAnimationRestartsFromAValueChangedFromOutside()
        {
            Recorder Target = new Recorder { JumpAt = 10, JumpTo = 100 };
            // The same outside jump, this time with a timer and step 5: writes 5 and 10, then
            // continues from 100.
            new Animation().BackgroundIntegerAnimation(Target, "Value", 120, 200, 5);
            Assert.True(PumpUntil(() => Target.Value == 120));
            // Pumps 300 ms more after the target is reached, so any timer still ticking would add
            // writes the next assertion catches.
            PumpUntil(() => false, 300);
            // One handler goes on from the new value; the replaced one writes nothing more.
            Assert.Equal(new[] { 5, 10, 105, 110, 115, 120 }, Target.Writes);
        }

        [Fact]
        public void AnimationsOfAMemberAlreadyAtTheTargetDoNothing()
        {
            Recorder Target = new Recorder();
            Animation Animation = new Animation();
            Stopwatch Watch = Stopwatch.StartNew();
            // The member already equals the target 0. The call is expected to still take its 100
            // ms but to write nothing.
            Animation.IntegerAnimation(Target, "Value", 0, 100);
            Assert.True(Watch.ElapsedMilliseconds >= 100);
            Assert.Empty(Target.Writes);
            // The other kinds show the same no-op: a timer that is not enabled, an empty thread
            // list, a size call that returns well inside its 1000 ms, and a fade thread never
            // started.
            Assert.False(Animation.BackgroundIntegerAnimation(Target, "Value", 0, 100).Enabled);
            Panel Panel = new Panel { BackColor = Color.Red, Size = new Size(5, 5) };
            Assert.Empty(Animation.ColorAnimation(Panel, "BackColor", Color.Red, 100));
            Watch.Restart();
            Animation.SizeAnimation(Panel, "Size", new Size(5, 5), 1000);
            Assert.True(Watch.ElapsedMilliseconds < 500);
            Bitmap Red = Filled(Color.Red);
            PictureBox Picture = new PictureBox { Image = Red };
            Assert.Equal(System.Threading.ThreadState.Unstarted, Animation.ImageFadeAnimation(Picture, "Image", Red).ThreadState);
        }

        [Fact]
        public void AMemberOfAnotherTypeOrAMissingOneSaysSo()
        {
            Label Label = new Label { Text = "text" };
            Animation Animation = new Animation();
            // A member of the wrong type gives InvalidCastException, and each message is compared
            // character for character. A missing member gives MissingMemberException naming
            // Label.Nope.
            Assert.Equal("The type of member (It got from MemberName) must be a Int32.",
                Assert.Throws<InvalidCastException>(() => Animation.IntegerAnimation(Label, "Text", 1, 10)).Message);
            Assert.Equal("The type of member (It got from MemberName) must be a  Double.",
                Assert.Throws<InvalidCastException>(() => Animation.DoubleAnimation(Label, "Text", 1, 10)).Message);
            Assert.Equal("The type of member (It got from MemberName) must be a  Color.",
                Assert.Throws<InvalidCastException>(() => Animation.ColorAnimation(Label, "Text", Color.Red, 10)).Message);
            Assert.Equal("The type of member (It got from MemberName) must be a  Size.",
                Assert.Throws<InvalidCastException>(() => Animation.SizeAnimation(Label, "Text", Size.Empty, 10)).Message);
            Assert.Equal("The type of member (It got from MemberName) must be a  Image.",
                Assert.Throws<InvalidCastException>(() => Animation.ImageFadeAnimation(Label, "Text", null)).Message);
            Assert.Contains("Label.Nope", Assert.Throws<MissingMemberException>(() => Animation.IntegerAnimation(Label, "Nope", 1, 10)).Message);
            Assert.Contains("Label.Nope", Assert.Throws<MissingMemberException>(() => Animation.DoubleAnimation(Label, "Nope", 1, 10)).Message);
        }
    }
}

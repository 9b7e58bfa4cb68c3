/*
 * Moves a member of any object, named by string and read and set through Interaction.CallByName,
 * from its current value to a target value over a given duration. Integer and double animations
 * run blocking loops that write one step, pump messages with Application.DoEvents and sleep, while
 * the background integer form advances one step per Windows Forms timer tick instead. Colors,
 * points and sizes are split into per-component integer animations running on separate threads
 * that share one argument object. Writes to a Control that needs invoking are marshaled to its
 * thread with Invoke. Unless PlayAnimationWithAnyValue is set, each step first checks that the
 * member still holds the value written last and, if not, restarts from the current value with the
 * time that is left.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Timer = System.Windows.Forms.Timer;
using static ElroDor.Tools.Common.CommonTools;

namespace ElroDor.Tools.AnimationMaker
{
	/// <summary>
	/// Every animation started from one instance, including those on worker threads and timer
	/// ticks, reads this instance's PlayAnimationWithAnyValue setting.
	/// </summary>
	public class Animation
	{
		/// <summary>
		/// Backing store for frames, which FadeImage replaces when LoadFramesFirst is set.
		/// </summary>
		private List<Image> _frames;

		/// <summary>
		/// When false, the step loops restart on finding the member changed by someone else; when
		/// true they skip that check and keep writing their own sequence.
		/// </summary>
		private bool _PlayAnimationWithAnyValue;

		public Animation()
		{
			PlayAnimationWithAnyValue = false;
		}

		/// <summary>
		/// Sets the argument's member to Value, moving onto the owning control's thread first when
		/// that control reports InvokeRequired.
		/// </summary>
		internal static void AccessValue<T>(AnimationArgument<T> Argument, T Value)
		{
			checked
			{
				// InvokeRequired is read by late binding, and the delegate re-enters this same
				// method on the UI thread, where the check is false and the set runs.
				if (Argument.Member.ParentClass is Control && Conversions.ToBoolean(NewLateBinding.LateGet(Argument.Member.ParentClass, null, "InvokeRequired", new object[0], null, null, null)))
				{
					((Control)Argument.Member.ParentClass).Invoke(new AccessValueDelegate<T>(AccessValue), new object[]
					{
						Argument,
						Value
					});
					return;
				}
				try
				{
					Interaction.CallByName(Argument.Member.ParentClass, Argument.Member.MemberName, CallType.Set, new object[]
					{
						Value
					});
				}
				catch (ArgumentException ex)
				{
					// Only an ArgumentException with this exact message is retried by calling the
					// method again with the same arguments; any other one propagates.
					if (ex.Message != "Destination array was not long enough. Check destIndex and length, and the array's lower bounds.")
					{
						throw ex;
					}
					AccessValue(Argument, Value);
				}
			}
		}

		/// <summary>
		/// Blocks the calling thread while the named int member moves by EachTimeChange per step
		/// toward ToValue, with Duration in milliseconds spread evenly over the steps.
		/// </summary>
		public void IntegerAnimation(object ParentClass, string MemberName, int ToValue, int Duration, int EachTimeChange = 1)
		{
			StringMember<int> member = new StringMember<int>();
			member.MemberName = MemberName;
			member.ParentClass = ParentClass;
			int elapsed = 0;
			checked
			{
				// With nothing to change, the call still waits about Duration milliseconds, one
				// Sleep(1) per pass while pumping messages, so callers that run several animations
				// in parallel still see them take the full time.
				if (member.Value == ToValue || member.Value - ToValue == 0)
				{
					for (int i = 0; i <= Duration; i++)
					{
						Thread.Sleep(1);
						Application.DoEvents();
					}
					return;
				}
				// The step carries the direction: positive when counting up, negative when
				// counting down.
				int step = (member.Value < ToValue) ? EachTimeChange : (EachTimeChange * -1);
				if (member.Value - ToValue == 0)
				{
					return;
				}
				// Interval is Duration over the number of steps. For 0 to 100 in 1000 ms by 5,
				// that is 100 / 5 = 20 steps of 50 ms each.
				int interval = (int)Math.Round((double)Duration / ((double)((member.Value < ToValue) ? (ToValue - member.Value) : (member.Value - ToValue)) / (double)EachTimeChange));
				// Restarts pass Duration minus the time already used, which can go negative; the
				// clamp keeps Thread.Sleep from getting a negative wait.
				if (interval < 0)
				{
					interval = 0;
				}
				AnimationArgument<int> animationArgument = new AnimationArgument<int>();
				animationArgument.Member = new StringMember<int>
				{
					MemberName = MemberName,
					ParentClass = ParentClass
				};
				animationArgument.Duration = Duration;
				animationArgument.ToValue = ToValue;
				int value;
				// Trace for 0 to 10 by 3: the loop writes 3, 6 and 9, then stops when value
				// reaches 12, and the check after the loop writes 10.
				for (value = member.Value + step; (step < 0) ? (value >= ToValue) : (value <= ToValue); value += step)
				{
					// Both branches reduce to ToValue minus the current value, keeping the sign,
					// so it is positive when counting up and negative when counting down.
					int remaining = (member.Value < ToValue) ? ((member.Value < ToValue) ? (ToValue - member.Value) : (member.Value - ToValue)) : ((member.Value < ToValue) ? ((ToValue - member.Value) * -1) : ((member.Value - ToValue) * -1));
					bool overshoot;
					if (step < 0)
					{
						overshoot = (remaining > step);
					}
					else
					{
						overshoot = (remaining < step);
					}
					// When the distance left is smaller than one step, the value jumps straight to
					// ToValue and the loop ends.
					if (value + step != ToValue)
					{
						if (overshoot)
						{
							member.Value = ToValue;
							break;
						}
					}
					// The value read here should be the one written on the previous pass (value -
					// step). Any other value means someone else changed the member, so the
					// animation starts over from that value using the remaining duration.
					if (!PlayAnimationWithAnyValue && Operators.ConditionalCompareObjectNotEqual(Interaction.CallByName(ParentClass, MemberName, CallType.Get, new object[0]), value - step, false))
					{
						this.IntegerAnimation(ParentClass, MemberName, ToValue, Duration - elapsed, EachTimeChange);
						return;
					}
					AccessValue(animationArgument, value);
					Application.DoEvents();
					// Elapsed counts planned interval time, not measured time, so a restart's
					// remaining duration ignores time spent in DoEvents or in oversleeping.
					elapsed += interval;
					Thread.Sleep(interval);
				}
				// When the distance is not a whole number of steps, the loop ends one step short
				// and the last write takes the value straight to ToValue.
				if (value - step != ToValue)
				{
					member.Value = ToValue;
				}
			}
		}

		/// <summary>
		/// Non-blocking form of IntegerAnimation: each tick of a Windows Forms timer writes one
		/// step, so ticks run through the message loop of the thread that owns the timer. The
		/// returned timer is live, and the caller can stop it early.
		/// </summary>
		public Timer BackgroundIntegerAnimation(object ParentClass, string MemberName, int ToValue, int Duration, int EachTimeChange = 1, Timer ReturnTimer = null)
		{
			StringMember<int> Member = new StringMember<int>();
			Member.MemberName = MemberName;
			Member.ParentClass = ParentClass;
			checked
			{
				// An idle new timer with no handler is returned so callers always get a Timer
				// back, even when no steps are needed.
				if (Member.Value == ToValue || Member.Value - ToValue == 0)
				{
					return new Timer();
				}
				int difference = (Member.Value < ToValue) ? (ToValue - Member.Value) : (Member.Value - ToValue);
				int interval = (int)Math.Round((double)Duration / ((double)difference / (double)EachTimeChange));
				// A Windows Forms timer does not accept an interval below 1, so short durations
				// over many steps are raised to 1 ms per tick.
				if (interval <= 0)
				{
					interval = 1;
				}
				AnimationArgument<int> animationArgument = new AnimationArgument<int>();
				int change = (Member.Value < ToValue) ? EachTimeChange : (EachTimeChange * -1);
				animationArgument.Member = Member;
				animationArgument.Duration = Duration;
				animationArgument.ToValue = ToValue;
				Timer timer;
				// A restart passes the running timer back in, so the object the first caller holds
				// is the one the restarted animation reuses.
				if (ReturnTimer == null)
				{
					timer = new Timer();
				}
				else
				{
					timer = ReturnTimer;
				}
				int Step = Member.Value + change;
				int elapsed = 0;
				timer.Enabled = true;
				timer.Interval = interval;
				EventHandler tick = null;
				// The handler captures Step, elapsed and Member, so their values carry from one
				// tick to the next; Step is always the value to write on the coming tick.
				tick = delegate (object sender, EventArgs e)
				{
					bool overshoot;
					int remaining = (Member.Value < ToValue) ? ((Member.Value < ToValue) ? (ToValue - Member.Value) : (Member.Value - ToValue)) : ((Member.Value < ToValue) ? ((ToValue - Member.Value) * -1) : ((Member.Value - ToValue) * -1));
					if (change < 0)
					{
						overshoot = (remaining > change);
					}
					else
					{
						overshoot = (remaining < change);
					}
					if (Step + change != ToValue)
					{
						if (overshoot)
						{
							timer.Dispose();
							Member.Value = ToValue;
							return;
						}
					}
					// Once Step reaches the target, the final value is written and the timer is
					// disposed, which stops further ticks.
					if (Step == ToValue)
					{
						timer.Dispose();
						Member.Value = ToValue;
						return;
					}
					// Step - change is the value written on the previous tick; any other current
					// value starts the animation over from that value with the remaining time.
					if (!PlayAnimationWithAnyValue && Operators.ConditionalCompareObjectNotEqual(Interaction.CallByName(ParentClass, MemberName, CallType.Get, new object[0]), Step - change, false))
					{
						// The restart attaches its own handler to the timer, so this one leaves it.
						timer.Tick -= tick;
						timer.Dispose();
						this.BackgroundIntegerAnimation(ParentClass, MemberName, ToValue, Duration - elapsed, EachTimeChange, timer);
						return;
					}
					Member.Value = Step;
					elapsed += interval;
					Step += change;
				};
				timer.Tick += tick;
				return timer;
			}
		}

		/// <summary>
		/// Frames built by the last fade that ran with LoadFramesFirst, in the order they were
		/// drawn.
		/// </summary>
		public List<Image> frames
		{
			get
			{
				return this._frames;
			}
			set
			{
				this._frames = value;
			}
		}

		/// <summary>
		/// Cross-fades the named Image member toward ToValue. The returned thread runs the fade
		/// when RunInBackground is set; otherwise the fade runs on the calling thread and the
		/// thread returned has not been started.
		/// </summary>
		public Thread ImageFadeAnimation(object ParentClass, string MemberName, Image ToValue, int Duration = 1000, float EachStep = 0.05f, bool LoadFramesFirst = false, bool RunInBackground = true)
		{
			Image image;
			try
			{
				image = (Image)Interaction.CallByName(ParentClass, MemberName, CallType.Get, new object[0]);
			}
			catch (InvalidCastException)
			{
				throw new InvalidCastException("The type of member (It got from MemberName) must be a  Image.");
			}
			catch (MissingMemberException)
			{
				throw new MissingMemberException(ParentClass.GetType().Name, MemberName);
			}
			Thread thread = new Thread(delegate (object state)
			{
				this.FadeImage((ImageArgument)state);
			});
			// Comparing two object references tests identity, so only the very same Image instance
			// counts as already at the target, and an unstarted thread comes back.
			if (Interaction.CallByName(ParentClass, MemberName, CallType.Get, new object[0]) == ToValue)
			{
				return thread;
			}
			ImageArgument imageArgument = new ImageArgument();
			imageArgument.Member = new StringMember<Image>
			{
				MemberName = MemberName,
				ParentClass = ParentClass
			};
			imageArgument.EachStep = EachStep;
			imageArgument.ToValue = ToValue;
			imageArgument.Duration = Duration;
			imageArgument.LoadFramesFirst = LoadFramesFirst;
			if (RunInBackground)
			{
				thread.Start(imageArgument);
			}
			else
			{
				this.FadeImage(imageArgument);
			}
			return thread;
		}

		/// <summary>
		/// Draws the target image over a copy of the current member image at an alpha that rises by
		/// EachStep on each pass, writing each frame to the member or collecting it in frames.
		/// </summary>
		private void FadeImage(ImageArgument Argument)
		{
			float alpha = 0f;
			Bitmap target = new Bitmap(Argument.ToValue);
			List<Image> loadedFrames = new List<Image>();
			// fadeIn is never cleared in this method, so alpha only rises here.
			bool fadeIn = true;
			Bitmap frame;
			Graphics graphics;
			ImageAttributes imageAttributes;
			while (true)
			{
				// The frame is cloned from the member's current value, so each pass draws over the
				// frame written on the previous pass.
				// A member that holds no image yet fades in from a clear frame of the target's size.
				frame = (Argument.Member.Value == null) ? new Bitmap(target.Width, target.Height) : (Bitmap)Argument.Member.Value.Clone();
				graphics = Graphics.FromImage(frame);
				// The identity color matrix with alpha in the fourth diagonal slot keeps the
				// target's colors and scales its opacity, so the first pass draws it fully
				// transparent.
				ColorMatrix colorMatrix = new ColorMatrix(new float[][]
				{
					new float[]
					{
						1f,
						0f,
						0f,
						0f,
						0f
					},
					new float[]
					{
						0f,
						1f,
						0f,
						0f,
						0f
					},
					new float[]
					{
						0f,
						0f,
						1f,
						0f,
						0f
					},
					new float[]
					{
						0f,
						0f,
						0f,
						alpha,
						0f
					},
					new float[]
					{
						0f,
						0f,
						0f,
						0f,
						1f
					}
				});
				imageAttributes = new ImageAttributes();
				imageAttributes.SetColorMatrix(colorMatrix, ColorMatrixFlag.Default, ColorAdjustType.Bitmap);
				graphics.DrawImage(target, new Rectangle(0, 0, target.Width, target.Height), 0, 0, target.Width, target.Height, GraphicsUnit.Pixel, imageAttributes);
				imageAttributes.Dispose();
				graphics.Dispose();
				if (fadeIn)
				{
					alpha += Argument.EachStep;
				}
				else
				{
					alpha -= Argument.EachStep;
				}
				// When frames are collected, the member is not written, so every frame is cloned
				// from the same starting image with the target drawn at a larger alpha.
				if (Argument.LoadFramesFirst)
				{
					loadedFrames.Add(frame);
				}
				else
				{
					Argument.Member.Value = frame;
				}
				// With the default 0.05 the loop ends once alpha reaches 1, after about 20 passes;
				// an EachStep of zero or less stops it after the first pass, through the alpha <=
				// 0 test.
				if (alpha >= 1f)
				{
					break;
				}
				if (alpha <= 0f)
				{
					break;
				}
			}
			target.Dispose();
			// When frames are collected, the member keeps its old image; otherwise it ends on the
			// ToValue instance itself instead of the last blended copy.
			if (Argument.LoadFramesFirst)
			{
				this.frames = loadedFrames;
				return;
			}
			Argument.Member.Value = Argument.ToValue;
		}

		/// <summary>
		/// Blocking double counterpart of IntegerAnimation. CheckPlayingAttention is the number of
		/// decimals used when deciding whether the member was changed by someone else.
		/// </summary>
		public void DoubleAnimation(object ParentClass, string MemberName, double ToValue, int Duration, double EachStep = 0.001, int CheckPlayingAttention = 4)
		{
			double current;
			try
			{
				current = Conversions.ToDouble(Interaction.CallByName(ParentClass, MemberName, CallType.Get, new object[0]));
			}
			catch (InvalidCastException)
			{
				throw new InvalidCastException("The type of member (It got from MemberName) must be a  Double.");
			}
			catch (MissingMemberException)
			{
				throw new MissingMemberException(ParentClass.GetType().Name, MemberName);
			}
			checked
			{
				// The equality test is late-bound on the current member value; when it already
				// matches, the call still waits about Duration milliseconds.
				if (Operators.ConditionalCompareObjectEqual(Interaction.CallByName(ParentClass, MemberName, CallType.Get, new object[0]), ToValue, false))
				{
					for (int i = 0; i <= Duration; i++)
					{
						Thread.Sleep(1);
						Application.DoEvents();
					}
					return;
				}
				double startValue = Conversions.ToDouble(Interaction.CallByName(ParentClass, MemberName, CallType.Get, new object[0]));
				// Scale is 10 raised to the number of characters after the last point in
				// Str(EachStep): 0.001 gives 1000 and 0.05 gives 100. With no point, LastIndexOf
				// returns -1 and the whole text, including Str's leading space, is counted.
				int scale = (int)Math.Round(Math.Pow(10.0, (double)Conversion.Str(EachStep).Substring(Conversion.Str(EachStep).LastIndexOf(".") + 1).Length));
				if (startValue - ToValue == 0.0)
				{
					return;
				}
				// The interval is Duration divided by the number of steps: the distance measured in
				// units of the last digit, over the units in one step. For 0 to 1 in 1000 ms with a
				// step of 0.05, that is 100 units over 5, so 20 steps of 50 ms.
				double interval = Duration / ((startValue < ToValue) ? ((ToValue - startValue) * (double)scale) : ((startValue - ToValue) * (double)scale)) * Math.Round(EachStep * scale);
				// The step carries the direction, so the loop below can add it both ways.
				double step = (startValue < ToValue) ? EachStep : (-EachStep);
				double elapsed = 0.0;
				AnimationArgument<double> animationArgument = new AnimationArgument<double>();
				animationArgument.Member = new StringMember<double>
				{
					MemberName = MemberName,
					ParentClass = ParentClass
				};
				animationArgument.Duration = Duration;
				animationArgument.ToValue = ToValue;
				double value;
				for (value = startValue + step; (step < 0.0) ? (value >= ToValue) : (value <= ToValue); value += step)
				{
					// Both values are formatted to CheckPlayingAttention decimals before
					// comparing, so float noise from repeated addition does not look like an
					// outside change: with 4 decimals, 0.30000000000000004 and 0.3 both give
					// 0.3000.
					if (!PlayAnimationWithAnyValue && Strings.FormatNumber(Interaction.CallByName(ParentClass, MemberName, CallType.Get, new object[0]), CheckPlayingAttention, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) != Strings.FormatNumber(value - step, CheckPlayingAttention, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault))
					{
						this.DoubleAnimation(ParentClass, MemberName, ToValue, (int)Math.Round(Duration - elapsed), EachStep, CheckPlayingAttention);
						return;
					}
					AccessValue(animationArgument, value);
					Application.DoEvents();
					elapsed += interval;
					Thread.Sleep((int)Math.Round(interval));
				}
				// Repeated addition can stop a little short of the target, so the exact ToValue is
				// always written last.
				AccessValue(animationArgument, ToValue);
			}
		}

		/// <summary>
		/// Starts four threads that animate the A, R, G and B members of one shared ChangingColor
		/// toward ToValue's components, then blocks about Duration milliseconds while pumping
		/// messages. With AbortAllThreads, the threads are aborted once that wait ends.
		/// </summary>
		public List<Thread> ColorAnimation(object ParentClass, string MemberName, Color ToValue, int Duration, int EachTimeChange = 1, bool AbortAllThreads = false)
		{
			Color color;
			try
			{
				object value = Interaction.CallByName(ParentClass, MemberName, CallType.Get, new object[0]);
				if (value == null)
				{
					color = default(Color);
				}
				else
				{
					color = (Color)value;
				}
			}
			catch (InvalidCastException)
			{
				throw new InvalidCastException("The type of member (It got from MemberName) must be a  Color.");
			}
			catch (MissingMemberException)
			{
				throw new MissingMemberException(ParentClass.GetType().Name, MemberName);
			}
			// The member is read a second time for the start color; a null value counts as the
			// default Color.
			object startValue = Interaction.CallByName(ParentClass, MemberName, CallType.Get, new object[0]);
			Color startColor;
			if (startValue == null)
			{
				startColor = default(Color);
			}
			else
			{
				startColor = (Color)startValue;
			}
			if (startColor == ToValue)
			{
				return new List<Thread>();
			}
			ChangingColor changingColor = new ChangingColor();
			changingColor.ParentClass = ParentClass;
			changingColor.MemberName = MemberName;
			ColorArgument colorArgument = new ColorArgument();
			colorArgument.Cco = changingColor;
			colorArgument.Duration = Duration;
			colorArgument.ToValue = ToValue;
			colorArgument.EachTimeChange = EachTimeChange;
			// All four threads get the same ColorArgument and so drive the same ChangingColor
			// instance, each through its own member name.
			Thread alphaThread = new Thread(new ParameterizedThreadStart(this.Alpha));
			alphaThread.Start(colorArgument);
			Thread redThread = new Thread(new ParameterizedThreadStart(this.Red));
			redThread.Start(colorArgument);
			Thread greenThread = new Thread(new ParameterizedThreadStart(this.Green));
			greenThread.Start(colorArgument);
			Thread blueThread = new Thread(new ParameterizedThreadStart(this.Blue));
			blueThread.Start(colorArgument);
			checked
			{
				for (int i = 0; i <= Duration; i++)
				{
					Application.DoEvents();
					Thread.Sleep(1);
				}
				// The list holds the threads in the order alpha, red, blue, green.
				List<Thread> threads = new List<Thread>();
				threads.Add(alphaThread);
				threads.Add(redThread);
				threads.Add(blueThread);
				threads.Add(greenThread);
				if (AbortAllThreads)
				{
					this.AbortAll(threads);
				}
				return threads;
			}
		}

		/// <summary>
		/// Calls Abort on each thread in the list, in list order.
		/// </summary>
		private void AbortAll(List<Thread> Threads)
		{
			checked
			{
				int last = Threads.Count - 1;
				for (int i = 0; i <= last; i++)
				{
					Threads[i].Abort();
				}
			}
		}

		/// <summary>
		/// Timer-driven counterpart of ColorAnimation: one BackgroundIntegerAnimation timer per
		/// channel on a shared ChangingColor, returned in the order A, B, G, R. A channel already
		/// at its target gets an idle timer.
		/// </summary>
		public List<Timer> BackgroundColorAnimation(object ParentClass, string MemberName, Color ToValue, int Duration, int EachTimeChange = 1)
		{
			ChangingColor changingColor = new ChangingColor();
			changingColor.ParentClass = ParentClass;
			changingColor.MemberName = MemberName;
			List<Timer> timers = new List<Timer>();
			timers.Add(this.BackgroundIntegerAnimation(changingColor, "A", ToValue.A, Duration, EachTimeChange, null));
			timers.Add(this.BackgroundIntegerAnimation(changingColor, "B", ToValue.B, Duration, EachTimeChange, null));
			timers.Add(this.BackgroundIntegerAnimation(changingColor, "G", ToValue.G, Duration, EachTimeChange, null));
			timers.Add(this.BackgroundIntegerAnimation(changingColor, "R", ToValue.R, Duration, EachTimeChange, null));
			return timers;
		}

		/// <summary>
		/// Runs ColorAnimation from a ColorArgument, with a step of 1 and no abort.
		/// </summary>
		private void ColorA(ColorArgument Argument)
		{
			this.ColorAnimation(Argument.Cco.ParentClass, Argument.Cco.MemberName, Argument.ToValue, Argument.Duration, 1, false);
		}

		/// <summary>
		/// Read by every step loop and tick handler before its outside-change check.
		/// </summary>
		public bool PlayAnimationWithAnyValue
		{
			get
			{
				return this._PlayAnimationWithAnyValue;
			}
			set
			{
				this._PlayAnimationWithAnyValue = value;
			}
		}

		/// <summary>
		/// Blue, Green, Red and Alpha are thread entry points: each unpacks the ColorArgument and
		/// runs a blocking IntegerAnimation on one channel of the shared ChangingColor.
		/// </summary>
		private void Blue(object e)
		{
			ColorArgument colorArgument = (ColorArgument)e;
			this.IntegerAnimation(colorArgument.Cco, "B", colorArgument.ToValue.B, colorArgument.Duration, colorArgument.EachTimeChange);
		}

		private void Green(object e)
		{
			ColorArgument colorArgument = (ColorArgument)e;
			this.IntegerAnimation(colorArgument.Cco, "G", colorArgument.ToValue.G, colorArgument.Duration, colorArgument.EachTimeChange);
		}

		private void Red(object e)
		{
			ColorArgument colorArgument = (ColorArgument)e;
			this.IntegerAnimation(colorArgument.Cco, "R", colorArgument.ToValue.R, colorArgument.Duration, colorArgument.EachTimeChange);
		}

		private void Alpha(object e)
		{
			ColorArgument colorArgument = (ColorArgument)e;
			this.IntegerAnimation(colorArgument.Cco, "A", colorArgument.ToValue.A, colorArgument.Duration, colorArgument.EachTimeChange);
		}

		/// <summary>
		/// Moves a Point member one unit per step on each axis. Y runs on a new thread and X on the
		/// calling thread, so the call returns when X is done while Y may still be moving.
		/// </summary>
		private void PointAnimation(object ParentClass, string MemberName, Point ToValue, int Duration)
		{
			Point point;
			try
			{
				object value = Interaction.CallByName(ParentClass, MemberName, CallType.Get, new object[0]);
				if (value == null)
				{
					point = default(Point);
				}
				else
				{
					point = (Point)value;
				}
			}
			catch (InvalidCastException)
			{
				throw new InvalidCastException("The type of member (It got from MemberName) must be a  Point.");
			}
			catch (MissingMemberException)
			{
				throw new MissingMemberException(ParentClass.GetType().Name, MemberName);
			}
			object startValue = Interaction.CallByName(ParentClass, MemberName, CallType.Get, new object[0]);
			Point startPoint;
			if (startValue == null)
			{
				startPoint = default(Point);
			}
			else
			{
				startPoint = (Point)startValue;
			}
			checked
			{
				if (startPoint == ToValue)
				{
					for (int i = 0; i <= Duration; i++)
					{
						Thread.Sleep(1);
						Application.DoEvents();
					}
					return;
				}
				// The Y thread and the X call share one PointArgument and one target member.
				Thread thread = new Thread(delegate (object state)
				{
					this.Y((PointArgument)state);
				});
				PointArgument pointArgument = new PointArgument
				{
					Member = new StringMember<Point>
					{
						MemberName = MemberName,
						ParentClass = ParentClass
					},
					Duration = Duration,
					ToValue = ToValue
				};
				thread.Start(pointArgument);
				this.X(pointArgument);
			}
		}

		/// <summary>
		/// X and Y copy the member's current point into a local and animate that copy by reference,
		/// writing each step back to the member through AccessControl.
		/// </summary>
		private void X(PointArgument Argument)
		{
			object value = Interaction.CallByName(Argument.Member.ParentClass, Argument.Member.MemberName, CallType.Get, new object[0]);
			Point point;
			if (value == null)
			{
				point = default(Point);
			}
			else
			{
				point = (Point)value;
			}
			this.XPointAnimation(ref point, Argument.ToValue.X, Argument.Duration, Argument);
		}

		/// <summary>
		/// Steps X by one unit per interval toward ToValue. Each write keeps the Y the member holds
		/// at that moment, so the two axis threads do not undo each other's progress.
		/// </summary>
		private void XPointAnimation(ref Point LocalPoint, int ToValue, int Duration, PointArgument Argument)
		{
			int current;
			try
			{
				current = LocalPoint.X;
			}
			catch (InvalidCastException)
			{
				throw new InvalidCastException("The type of member (It got from MemberName) must be a  Integer.");
			}
			catch (MissingMemberException)
			{
				throw new MissingMemberException(LocalPoint.GetType().Name, "X");
			}
			checked
			{
				if (LocalPoint.X == ToValue)
				{
					for (int i = 0; i <= Duration; i++)
					{
						Thread.Sleep(1);
						Application.DoEvents();
					}
					return;
				}
				int x = LocalPoint.X;
				// One step per unit of distance: X from 0 to 200 in 1000 ms gives 1000 / 200 = 5
				// ms per step.
				int interval = (int)Math.Round((double)Duration / (double)((x < ToValue) ? (ToValue - x) : (x - ToValue)));
				if (interval < 0)
				{
					interval = 0;
				}
				int elapsed = 0;
				int increment = (x < ToValue) ? 1 : -1;
				int position;
				for (position = x + increment; (increment < 0) ? (position >= ToValue) : (position <= ToValue); position += increment)
				{
					if (!PlayAnimationWithAnyValue)
					{
						// LocalPoint is a local copy of the point, so this check compares against
						// the last value this loop wrote.
						if (LocalPoint.X != position - ((x < ToValue) ? 1 : -1))
						{
							this.XPointAnimation(ref LocalPoint, ToValue, Duration - elapsed, Argument);
							return;
						}
					}
					LocalPoint.X = position;
					// Y is read from the member just before this write, so the new Point holds the
					// other thread's latest Y.
					this.AccessControl(Argument, new Point(position, Conversions.ToInteger(NewLateBinding.LateGet(Interaction.CallByName(Argument.Member.ParentClass, Argument.Member.MemberName, CallType.Get, new object[0]), null, "Y", new object[0], null, null, null))));
					Application.DoEvents();
					elapsed += interval;
					Thread.Sleep(interval);
				}
			}
		}

		/// <summary>
		/// Thread entry for the vertical axis of PointAnimation.
		/// </summary>
		private void Y(PointArgument Argument)
		{
			object value = Interaction.CallByName(Argument.Member.ParentClass, Argument.Member.MemberName, CallType.Get, new object[0]);
			Point point;
			if (value == null)
			{
				point = default(Point);
			}
			else
			{
				point = (Point)value;
			}
			this.YPointAnimation(ref point, Argument.ToValue.Y, Argument.Duration, Argument);
		}

		/// <summary>
		/// Mirror of XPointAnimation for Y; restarts with the remaining time when LocalPoint.Y is
		/// not the value written last.
		/// </summary>
		private void YPointAnimation(ref Point LocalPoint, int ToValue, int Duration, PointArgument Argument)
		{
			int current;
			try
			{
				current = LocalPoint.Y;
			}
			catch (InvalidCastException)
			{
				throw new InvalidCastException("The type of member (It got from MemberName) must be a  Integer.");
			}
			catch (MissingMemberException)
			{
				throw new MissingMemberException(LocalPoint.GetType().Name, "Y");
			}
			checked
			{
				if (LocalPoint.Y == ToValue)
				{
					for (int i = 0; i <= Duration; i++)
					{
						Thread.Sleep(1);
						Application.DoEvents();
					}
					return;
				}
				int y = LocalPoint.Y;
				int interval = (int)Math.Round((double)Duration / (double)((y < ToValue) ? (ToValue - y) : (y - ToValue)));
				if (interval < 0)
				{
					interval = 0;
				}
				int elapsed = 0;
				int increment = (y < ToValue) ? 1 : -1;
				int position;
				for (position = y + increment; (increment < 0) ? (position >= ToValue) : (position <= ToValue); position += increment)
				{
					if (!PlayAnimationWithAnyValue)
					{
						if (LocalPoint.Y != position - ((y < ToValue) ? 1 : -1))
						{
							this.YPointAnimation(ref LocalPoint, ToValue, Duration - elapsed, Argument);
							return;
						}
					}
					LocalPoint.Y = position;
					// X is read from the member just before this write, so the new Point holds the
					// other thread's latest X.
					this.AccessControl(Argument, new Point(Conversions.ToInteger(NewLateBinding.LateGet(Interaction.CallByName(Argument.Member.ParentClass, Argument.Member.MemberName, CallType.Get, new object[0]), null, "X", new object[0], null, null, null)), position));
					Application.DoEvents();
					elapsed += interval;
					Thread.Sleep(interval);
				}
			}
		}

		/// <summary>
		/// Writes a Point to the member, first re-entering itself through Invoke on the control's
		/// thread when InvokeRequired is true.
		/// </summary>
		private void AccessControl(PointArgument Argument, Point Value)
		{
			if (Argument.Member.ParentClass is Control && Conversions.ToBoolean(NewLateBinding.LateGet(Argument.Member.ParentClass, null, "InvokeRequired", new object[0], null, null, null)))
			{
				Animation.PointAccess method = new Animation.PointAccess(this.AccessControl);
				((Control)Argument.Member.ParentClass).Invoke(method, new object[]
				{
					Argument,
					Value
				});
				return;
			}
			Interaction.CallByName(Argument.Member.ParentClass, Argument.Member.MemberName, CallType.Set, new object[]
			{
				Value
			});
		}

		/// <summary>
		/// Animates Width and Height on two new threads, each a one-unit IntegerAnimation on the
		/// shared SizeMember, then blocks about Duration milliseconds while pumping messages.
		/// </summary>
		public void SizeAnimation(object ParentClass, string MemberName, Size ToValue, int Duration)
		{
			Size size;
			try
			{
				object value = Interaction.CallByName(ParentClass, MemberName, CallType.Get, new object[0]);
				Size currentSize;
				if (value == null)
				{
					currentSize = default(Size);
				}
				else
				{
					currentSize = (Size)value;
				}
				size = currentSize;
			}
			catch (InvalidCastException)
			{
				throw new InvalidCastException("The type of member (It got from MemberName) must be a  Size.");
			}
			catch (MissingMemberException)
			{
				throw new MissingMemberException(ParentClass.GetType().Name, MemberName);
			}
			object startValue = Interaction.CallByName(ParentClass, MemberName, CallType.Get, new object[0]);
			Size startSize;
			if (startValue == null)
			{
				startSize = default(Size);
			}
			else
			{
				startSize = (Size)startValue;
			}
			// Unlike the point and integer forms, an unchanged size returns at once with no wait.
			if (startSize == ToValue)
			{
				return;
			}
			// Both threads get the same SizeArgument, so both change the same SizeMember, through
			// its Width and Height members.
			Thread heightThread = new Thread(delegate (object state)
			{
				this.Height((SizeArgument)state);
			});
			SizeArgument sizeArgument = new SizeArgument
			{
				Member = new SizeMember
				{
					MemberName = MemberName,
					ParentClass = ParentClass
				},
				Duration = Duration,
				ToValue = ToValue
			};
			heightThread.Start(sizeArgument);
			Thread widthThread = new Thread(delegate (object state)
			{
				this.Width((SizeArgument)state);
			});
			widthThread.Start(sizeArgument);
			checked
			{
				for (int i = 0; i <= Duration; i++)
				{
					Application.DoEvents();
					Thread.Sleep(1);
				}
			}
		}

		/// <summary>
		/// Thread entry that animates the Width member of the SizeMember by one unit per step.
		/// </summary>
		private void Width(SizeArgument Argument)
		{
			this.IntegerAnimation(Argument.Member, "Width", Argument.ToValue.Width, Argument.Duration, 1);
		}

		/// <summary>
		/// Steps Width by one unit per interval, using the same restart rule as XPointAnimation,
		/// and writes each full Size through AccessSize.
		/// </summary>
		private void XSizeAnimation(SizeMember Member, int ToValue, int Duration, SizeArgument Argument)
		{
			int width;
			try
			{
				width = Member.Value.Width;
			}
			catch (InvalidCastException)
			{
				throw new InvalidCastException("The type of member (It got from MemberName) must be a  Integer.");
			}
			catch (MissingMemberException)
			{
				throw new MissingMemberException(Member.Value.GetType().Name, "Width");
			}
			checked
			{
				if (Member.Value.Width == ToValue)
				{
					return;
				}
				int startWidth = Member.Value.Width;
				int interval = (int)Math.Round((double)Duration / (double)((startWidth < ToValue) ? (ToValue - startWidth) : (startWidth - ToValue)));
				if (interval < 0)
				{
					interval = 0;
				}
				int elapsed = 0;
				int increment = (startWidth < ToValue) ? 1 : -1;
				int value;
				for (value = startWidth + increment; (increment < 0) ? (value >= ToValue) : (value <= ToValue); value += increment)
				{
					if (!PlayAnimationWithAnyValue)
					{
						if (Member.Value.Width != value - ((startWidth < ToValue) ? 1 : -1))
						{
							this.XSizeAnimation(Member, ToValue, Duration - elapsed, Argument);
							return;
						}
					}
					// The current Height is taken from Member.Value at each write, so a height
					// change made in the meantime is kept.
					this.AccessSize(Argument, new Size(value, Member.Value.Height));
					Application.DoEvents();
					elapsed += interval;
					Thread.Sleep(interval);
				}
			}
		}

		private void Height(SizeArgument Argument)
		{
			this.IntegerAnimation(Argument.Member, "Height", Argument.ToValue.Height, Argument.Duration, 1);
		}

		/// <summary>
		/// Height counterpart of XSizeAnimation, keeping the current Width on each write.
		/// </summary>
		private void YSizeAnimation(ref SizeMember Member, int ToValue, int Duration, SizeArgument Argument)
		{
			int height;
			try
			{
				height = Member.Value.Height;
			}
			catch (InvalidCastException)
			{
				throw new InvalidCastException("The type of member (It got from MemberName) must be a  Integer.");
			}
			catch (MissingMemberException)
			{
				throw new MissingMemberException(Member.Value.GetType().Name, "Height");
			}
			checked
			{
				if (Member.Value.Height == ToValue)
				{
					return;
				}
				int startHeight = Member.Value.Height;
				int interval = (int)Math.Round((double)Duration / (double)((startHeight < ToValue) ? (ToValue - startHeight) : (startHeight - ToValue)));
				if (interval < 0)
				{
					interval = 0;
				}
				int elapsed = 0;
				int increment = (startHeight < ToValue) ? 1 : -1;
				int value;
				for (value = startHeight + increment; (increment < 0) ? (value >= ToValue) : (value <= ToValue); value += increment)
				{
					if (!PlayAnimationWithAnyValue)
					{
						if (Member.Value.Height != value - ((startHeight < ToValue) ? 1 : -1))
						{
							this.YSizeAnimation(ref Member, ToValue, Duration - elapsed, Argument);
							return;
						}
					}
					this.AccessSize(Argument, new Size(Member.Value.Width, value));
					Application.DoEvents();
					elapsed += interval;
					Thread.Sleep(interval);
				}
			}
		}

		/// <summary>
		/// Writes a Size through Member.Value, moving onto the control's thread with Invoke first
		/// when the parent control reports InvokeRequired.
		/// </summary>
		private void AccessSize(SizeArgument Argument, Size Value)
		{
			if (Argument.Member.ParentClass is Control && Conversions.ToBoolean(NewLateBinding.LateGet(Argument.Member.ParentClass, null, "InvokeRequired", new object[0], null, null, null)))
			{
				Animation.SizeAccess method = new Animation.SizeAccess(this.AccessSize);
				((Control)Argument.Member.ParentClass).Invoke(method, new object[]
				{
					Argument,
					Value
				});
				return;
			}
			Argument.Member.Value = Value;
		}

		/// <summary>
		/// These delegates have the same signatures as AccessValue, AccessControl and AccessSize,
		/// so Control.Invoke can call those methods again on the UI thread.
		/// </summary>
		private delegate void AccessValueDelegate<T>(AnimationArgument<T> Argument, T Value);

		private delegate void PointAccess(PointArgument Argument, Point Value);

		private delegate void SizeAccess(SizeArgument Argument, Size Value);
	}
}

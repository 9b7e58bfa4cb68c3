using System.Drawing;
using static ElroDor.Tools.Common.CommonTools;

namespace ElroDor.Tools.AnimationMaker
{
	/// <summary>
	/// What one animation works on: the member it writes, how long it takes and where it ends.
	/// </summary>
	public class AnimationArgument<T>
	{
		private StringMember<T> _Member;

		private int _Duration;

		private T _ToValue;

		public StringMember<T> Member
		{
			get
			{
				return this._Member;
			}
			set
			{
				this._Member = value;
			}
		}

		public int Duration
		{
			get
			{
				return this._Duration;
			}
			set
			{
				this._Duration = value;
			}
		}

		public T ToValue
		{
			get
			{
				return this._ToValue;
			}
			set
			{
				this._ToValue = value;
			}
		}
	}

	public class ImageArgument : AnimationArgument<Image>
	{
		private float _EachStep;

		private bool _LoadFramesFirst;

		/// <summary>
		/// How much the target's alpha grows from one frame to the next.
		/// </summary>
		public float EachStep
		{
			get
			{
				return this._EachStep;
			}
			set
			{
				this._EachStep = value;
			}
		}

		public bool LoadFramesFirst
		{
			get
			{
				return this._LoadFramesFirst;
			}
			set
			{
				this._LoadFramesFirst = value;
			}
		}
	}

	public class PointArgument : AnimationArgument<Point>
	{
	}

	public class SizeArgument : AnimationArgument<Size>
	{
		/// <summary>
		/// The same member as the base one, typed as the SizeMember that exposes Width and Height.
		/// </summary>
		public new SizeMember Member
		{
			get
			{
				return (SizeMember)base.Member;
			}
			set
			{
				base.Member = value;
			}
		}
	}

	public class ColorArgument
	{
		private ChangingColor _Cco;

		private int _Duration;

		private Color _ToValue;

		private int _EachTimeChange;

		public ChangingColor Cco
		{
			get
			{
				return this._Cco;
			}
			set
			{
				this._Cco = value;
			}
		}

		public int Duration
		{
			get
			{
				return this._Duration;
			}
			set
			{
				this._Duration = value;
			}
		}

		public Color ToValue
		{
			get
			{
				return this._ToValue;
			}
			set
			{
				this._ToValue = value;
			}
		}

		public int EachTimeChange
		{
			get
			{
				return this._EachTimeChange;
			}
			set
			{
				this._EachTimeChange = value;
			}
		}
	}
}

using Brivelin.CyMath;
using Brivelin.CyCore.Cursors;

namespace Brivelin.CyCore.Tools
{
	namespace MultiSelection
	{
		/// <summary>
		/// <c>MultiSelectionModification</c> stores all nessesary data about <c>Selection</c> object 
		/// when multi select <c>Tool</c> is used.
		/// </summary>
		public class MultiSelectionModification
		{
			private readonly BaseObject baseObject;
			/// <summary>
			/// The point fields are readonly references; callers change the vectors' contents, not
			/// the references, so a tool can write through the getters.
			/// </summary>
			private readonly Vector3 mutationOrigin;
			private readonly Vector3 lastCurrentPoint;
			private readonly Vector3 currentPoint;
			private readonly ToolConstraintStack toolConstraintStack;
			private Cursor cursor;
			/// <summary>
			/// Constructs a new <c>MultiSelectionModification</c> object.
			/// </summary>
			/// <param name="baseObject"></param>
			public MultiSelectionModification( BaseObject baseObject )
			{
				this.baseObject = baseObject;
				// Each object gets its own points and constraint stack, so moving one selected
				// object does not change another's state.
				mutationOrigin = new Vector3();
				lastCurrentPoint = new Vector3();
				currentPoint = new Vector3();
				toolConstraintStack = new ToolConstraintStack();
				cursor = null;
			}
			/// <summary>
			/// Gets the <c>BaseObject</c> that has to be transformed.
			/// </summary>
			public BaseObject TransformableObject
			{
				get { return baseObject; }
			}
			/// <summary>
			/// Gets the mutation origin necessary for the spcecific calculations.
			/// </summary>
			public Vector3 MutationOrigin
			{
				get { return mutationOrigin; }
			}
			/// <summary>
			/// Gets the last dislayed <c>currentPoint</c> as it is stored in the <c>Tool</c>
			/// that uses the <c>MultiSelectionModification</c>.
			/// </summary>
			public Vector3 LastCurrentPoint
			{
				get { return lastCurrentPoint; }
			}
			/// <summary>
			/// Gets the current point/next mutation origin as it is stored in the 
			/// <c>Tool</c> that uses the <c>MultiSelectionModification</c>.
			/// </summary>
			public Vector3 CurrentPoint
			{
				get { return currentPoint; }
			}
			/// <summary>
			/// Gets the <c>ToolConstraintStack</c> as it is stored in the 
			/// <c>Tool</c> that uses the <c>MultiSelectionModification</c>.
			/// </summary>
			public ToolConstraintStack ToolConstraintStack
			{
				get { return toolConstraintStack; }
			}
			/// <summary>
			/// Gets or Sets individually the cursor in the <c>Tool</c> that uses 
			/// the <c>MultiSelectionModification</c>.
			/// </summary>
			public Cursor Cursor
			{
				get
				{
					return cursor;
				}
				set
				{
					cursor = value;
				}
			}
		}
	}
}

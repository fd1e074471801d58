/*
 * Pen dash styles grouped in numeric bands: basic dashes 0 to 4, the ISO128 band 10 to 29, the
 * deviation band 50 to 70, and custom styles from 100. Dashed and dot are aliases of Dash and Dot.
 */
namespace Brivelin.CyGUI.Drawing
{
	public enum PenStyle
	{
        Solid,
        Dash,
        Dot,
        DashDot,
        DashDotDot,

        /// <summary>
        /// Deviation_1 to Deviation_10 take 51 to 60, and Deviation_End is 70, so 61 to 69 have no
        /// names.
        /// </summary>
        Deviation_Begin = 50,
        Deviation_1,
        Deviation_2,
        Deviation_3,
        Deviation_4,
        Deviation_5,
        Deviation_6,
        Deviation_7,
        Deviation_8,
        Deviation_9,
        Deviation_10,
        Deviation_End = Deviation_Begin+20,

        /// <summary>
        /// Members are offsets from 10, so ISO128_05 is 15. The band is declared after the
        /// deviation band but lies lower in value.
        /// </summary>
        ISO128_Begin = 10,
        ISO128_02=ISO128_Begin+2,
        ISO128_04=ISO128_Begin+4,
        ISO128_05=ISO128_Begin+5,
        ISO128_07=ISO128_Begin+7,
        ISO128_08=ISO128_Begin+8,
        ISO128_09=ISO128_Begin+9,
        ISO128_End = 29,

        /// <summary>
        /// Solid05ArrowType37 follows implicitly as 101.
        /// </summary>
        CustomTemplate =100,
        Solid05ArrowType37,
        // name of another version
        Dashed = Dash,
        // name of another version 024 uses
        dot = Dot
	}
}

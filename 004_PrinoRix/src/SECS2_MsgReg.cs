/*
 * Registers a fixed list of SECS-II stream and function pairs with the equipment object one by one
 * through set_pri_msg, in the order written, and stops at the first call that reports an error.
 */
using System.Windows.Forms;


namespace PrinoRix
{
	public class SECS2_MsgReg
	{
		/// <summary>
		/// Must be set before set_SECS2_msg is called, since that method dereferences it with no
		/// null check.
		/// </summary>
		public ObdeLia.DshEquipment eq_class = null;
		public int eqid = 0;

		public SECS2_MsgReg() { }
		public SECS2_MsgReg(int eqid)
		{
			this.eqid = eqid;
		}

		/// <summary>
		/// Returns 0 once every pair is registered, otherwise the first non-zero code from
		/// set_pri_msg, and pairs after the failing one stay unregistered. The while loop runs at
		/// most once and exists only so each break can jump straight to the return.
		/// </summary>
		public int set_SECS2_msg()
		{
			int rv = 0;
			while (true)
			{
				// Each result is kept in rv, so the value returned is exactly the code of the call
				// that broke out.
				if ((rv = eq_class.set_pri_msg(1, 15)) != 0) break; // S1F15
				if ((rv = eq_class.set_pri_msg(1, 17)) != 0) break; // S1F17
				if ((rv = eq_class.set_pri_msg(2, 17)) != 0) break; // S2F17
				if ((rv = eq_class.set_pri_msg(2, 23)) != 0) break; // S2F23

				if ((rv = eq_class.set_pri_msg(2, 41)) != 0) break; // S2F41 host command
				if ((rv = eq_class.set_pri_msg(2, 43)) != 0) break; // S2F43
				if ((rv = eq_class.set_pri_msg(2, 45)) != 0) break; // S2F45
				if ((rv = eq_class.set_pri_msg(2, 49)) != 0) break; // S2F49(extended host command)

				if ((rv = eq_class.set_pri_msg(3, 17)) != 0) break; // S3F17
				if ((rv = eq_class.set_pri_msg(3, 23)) != 0) break; // S3F23
				if ((rv = eq_class.set_pri_msg(3, 25)) != 0) break; // S3F25
				if ((rv = eq_class.set_pri_msg(3, 27)) != 0) break; // S3F27
				if ((rv = eq_class.set_pri_msg(3, 35)) != 0) break; // S3F35

				if ((rv = eq_class.set_pri_msg(10, 3)) != 0) break; // S10F3
				if ((rv = eq_class.set_pri_msg(10, 5)) != 0) break; // S10F5

				if ((rv = eq_class.set_pri_msg(14, 9)) != 0) break; // S14F9
				if ((rv = eq_class.set_pri_msg(14, 11)) != 0) break; // S14F11
				if ((rv = eq_class.set_pri_msg(14, 19)) != 0) break; // S14F19

				if ((rv = eq_class.set_pri_msg(16, 5)) != 0) break; // S16F5
				if ((rv = eq_class.set_pri_msg(16, 11)) != 0) break; // S16F11
				if ((rv = eq_class.set_pri_msg(16, 15)) != 0) break; // S16F15
				if ((rv = eq_class.set_pri_msg(16, 17)) != 0) break; // S16F17
				if ((rv = eq_class.set_pri_msg(16, 27)) != 0) break; // S16F27

				if ((rv = eq_class.set_pri_msg(5, 1)) != 0) break; // S5F1
				if ((rv = eq_class.set_pri_msg(6, 1)) != 0) break; // S6F1
				if ((rv = eq_class.set_pri_msg(6, 11)) != 0) break; // S6F11
				if ((rv = eq_class.set_pri_msg(6, 13)) != 0) break; // S6F13
				if ((rv = eq_class.set_pri_msg(7, 27)) != 0) break; // S7F27
				if ((rv = eq_class.set_pri_msg(7, 29)) != 0) break; // S7F29

				// Primary
				if ((rv = eq_class.set_pri_msg(10, 1)) != 0) break; // S10F1
				if ((rv = eq_class.set_pri_msg(14, 21)) != 0) break; // S14F21

				if ((rv = eq_class.set_pri_msg(7, 1)) != 0) break; // S7F1
				if ((rv = eq_class.set_pri_msg(7, 3)) != 0) break; // S7F3
				if ((rv = eq_class.set_pri_msg(7, 5)) != 0) break; // S7F5
				if ((rv = eq_class.set_pri_msg(7, 23)) != 0) break; // S7F23
				if ((rv = eq_class.set_pri_msg(7, 25)) != 0) break; // S7F25

				if ((rv = eq_class.set_pri_msg(15, 3)) != 0) break; // S15F3
				if ((rv = eq_class.set_pri_msg(15, 5)) != 0) break; // S15F5
				if ((rv = eq_class.set_pri_msg(15, 13)) != 0) break;  // S15F13
				if ((rv = eq_class.set_pri_msg(15, 17)) != 0) break; // S15F17

				// Reached only when every call returned 0, which leaves rv at 0.
				break;
			}

			return rv;
		}
	}
}

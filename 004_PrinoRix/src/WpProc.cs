/*
 * Runs one carrier's job cycle as a state machine on a background thread, as either the host side
 * or the equipment side, chosen in start_proc. Each pass waits on trigEvent, lets wp_func.wait_msg
 * move the next message from msg_queue into qmsg, and then acts on the processing state held in
 * DshWpInfo, which set_state keeps in step with the local state field. The equipment side takes a
 * job from recipe through process job and control job to completion and deletion, reporting most
 * steps as S6F11 events with status variable updates. The host side sends the S15F13, S16F11,
 * S14F9 and S14F11 requests and follows incoming S6F11 messages. Progress goes to the main and
 * monitor windows by synchronous Win32 messages, and abort_flag together with trigEvent ends the
 * thread.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Threading;
using ObdeLia;

namespace PrinoRix {
	public class WpProc {
		string carid;
		string rcpid;
		string prjid;
		string prj_state;
		string cjid;
		/// <summary>
		/// Control job state taken from sim_const and written to status variable 8230; it is set to
		/// 0 once the control job is deleted.
		/// </summary>
		int cj_state;
		int load_car_access_status;

		private DshWpInfo wp_info;
		private formMain fm;
		/// <summary>
		/// Main form handle, refreshed in start_proc; it receives WM_proc_lamp with 1 when a job
		/// starts and 0 when the job is deleted.
		/// </summary>
		private static IntPtr h_main;
		/// <summary>
		/// Target of every monitor message in this class; start_proc assigns it before the thread
		/// starts.
		/// </summary>
		public  static IntPtr h_monitor;
		private DshSV sv_class;
		private DshCar car_class;

		/// <summary>
		/// Auto-reset, so each Set releases exactly one WaitOne in the thread loop before the event
		/// closes again.
		/// </summary>
		public  AutoResetEvent trigEvent;
		private System.Threading.Thread thread;

		public  DshList msg_queue;
		/// <summary>
		/// Last message taken from the queue; passes that skip the wait reuse it unchanged, so
		/// qmsg.code tests there still see the message that began the chain.
		/// </summary>
		public  DshWpInfo.DSH_WP_MSG qmsg;

		public  int eqid = 0;
		public  int state = 0;

		/// <summary>
		/// Any nonzero value ends the thread loop; it is passed by ref to wait_msg so that the wait
		/// can also see it.
		/// </summary>
		public  int abort_flag = 0;
		public  int port = 1;
		/// <summary>
		/// Shared by both thread types: 1 while a processing loop runs and 0 after it returns.
		/// </summary>
		public  static int active_flag;
		public  static bool activated = false;

		/// <summary>
		/// Response objects are static and replaced by a new instance on each send.
		/// </summary>
		static ControlJobResponse s14f9_rsp;
		static ControlJobResponse s14f11_rsp;
		static DshS16Rsp s16f11_rsp = new DshS16Rsp();
		RecipeResponse rsp_s15f13  = new RecipeResponse();

		/// <summary>
		/// Registers this instance as DshWpInfo.wp_proc and starts in SOPE_IDLE; no thread runs
		/// until start_proc is called.
		/// </summary>
		public WpProc() {
			set_state(DshWpInfo.SOPE_IDLE);
			fm = formMain.fm;
			h_main = fm.Handle;
			trigEvent	= new AutoResetEvent(false);
			msg_queue = new DshList(16);
			wp_info		= new DshWpInfo();
			qmsg			= new DshWpInfo.DSH_WP_MSG();
			DshWpInfo.wp_proc = this;
		}
		/// <summary>
		/// Keeps the local field and the shared DshWpInfo state equal, because the loop re-reads
		/// the shared value on every pass.
		/// </summary>
		private void set_state(int st) {
			state = st;
			DshWpInfo.set_proc_state(st);
		}
		/// <summary>
		/// Side 0 from the main form selects the host thread; any other value selects the equipment
		/// thread.
		/// </summary>
		public void start_proc() {
			eqid    = DshWpInfo.eqid;
			h_main  = fm.Handle;
			h_monitor = DshWpInfo.get_monitor_handle();

			set_state(DshWpInfo.SOPE_PROC_IDLE);

			if (fm.get_side() == 0) {
				thread = new System.Threading.Thread(HOST_proc_thread);
			}
			else {
				thread = new System.Threading.Thread(EQ_proc_thread);
			}
			thread.Start();
		}
		/// <summary>
		/// Setting the event after the flag wakes a thread blocked in WaitOne, so it checks the
		/// flag and leaves at once.
		/// </summary>
		public void stop_proc() {
			this.abort_flag = 1;
			trigEvent.Set();
		}
		public void set_carid(string cid) {
			carid = cid;
		}
		/// <summary>
		/// 中断要求
		/// </summary>
		public void set_abort_flag() {
			// Only sets the flag; a thread blocked in WaitOne keeps waiting until the next
			// trigEvent.Set.
			this.abort_flag = 1;
		}
		/// <summary>
		/// エラーで中断
		/// </summary>
		/// <param name="err_str"></param>
		private void error_abort(string err_str) {
			// When this is called inside the loop, the caller's break leaves the switch, and the
			// while test then sees abort_flag and ends the thread.
			OutLog(err_str);
			abort_flag = 1;
			trigEvent.Set();
		}
		/// <summary>
		/// 処理スレッド
		/// ここが中心プロセス
		/// </summary>
		private void EQ_proc_thread() {
			active_flag = 1;

			int rt = 0;
			state = DshWpInfo.SOPE_PROC_IDLE;
			int no_wait = 0;

			sv_class	= new DshSV();
			car_class	= new DshCar();

			// When no_wait is 1, the pass skips the wait and sleeps 100 ms, so one trigger can
			// carry the machine through several states in a row.
			while (abort_flag == 0) {
				if (no_wait == 0) {
					trigEvent.WaitOne();

					// Checked right after waking so that stop_proc ends the thread before any
					// message is read.
					if (this.abort_flag != 0) break;

					rt = wp_func.wait_msg(ref abort_flag,
																ref msg_queue,
																ref qmsg);

					if (this.abort_flag != 0)  break;
				}
				else {
					//msg_queue が temporary state の時
					//スレッドのトリガなしで　時間経過させて動かす
					System.Threading.Thread.Sleep(100);
				}
				no_wait = 0;
				// The state is re-read from DshWpInfo, so a state set outside this thread takes
				// effect on the next pass.
				state = DshWpInfo.get_proc_state();
				switch (state) {
					case DshWpInfo.SOPE_PROC_IDLE:
						// The cycle starts only on an S15F13 request; any other message leaves the
						// machine idle.
						if (this.qmsg.code == DshWpInfo.REQ_MSG_S15F13) {
							WinAPI.SendMessage(h_main, wm_msg.WM_proc_lamp, 1, 0);
							port = DshWpInfo.get_port();

							carid = DshWpInfo.get_carid();
							// Sends empty strings for the pt and dock texts, clearing them, and
							// shows the carrier id as the work text on this port.
							send_monitor_pt_dock("", "", carid);

							rcpid = DshWpInfo.get_rcpid();
							sv_class.set_id(8226u);
							sv_class.set_value(rcpid);

							send_monitor_msg(wm_msg.WM_rcpid, rcpid);

							set_state(DshWpInfo.SOPE_PPID_READY);
						}
						break;

					case DshWpInfo.SOPE_PPID_READY:
						if (this.qmsg.code == DshWpInfo.REQ_MSG_S16F11) {
							prjid = DshWpInfo.get_prjid();
							sv_class.set_id(8227u);
							sv_class.set_value(prjid);

							send_monitor_msg(wm_msg.WM_prjid, prjid);

							// Status variable 8228 holds the process job state text and is
							// rewritten before each event that follows a change.
							prj_state = "PRJOBPOOLED";
							sv_class.set_id(8228u);
							sv_class.set_value(prj_state);

							// send_s6f11_wait returns 0 on success; any other code aborts the
							// thread and leaves the state at SOPE_PPID_READY.
							rt = send_s6f11_wait(15801u);
							if (rt != 0) {
								this.error_abort("S6F11 send error CEID = CE_PrJobPooled");
								break;
							}
							set_state(DshWpInfo.SOPE_PRJ_READY);
							disp_state(" Process Job Ready, ﾎｽﾄ Control Job待ち");
						}
						break;

					case DshWpInfo.SOPE_PRJ_READY:
						if (this.qmsg.code == DshWpInfo.REQ_MSG_S14F9) {
							cjid = DshWpInfo.get_cjid();
							ControlJob co = new ControlJob(cjid);
							// The control job is stored as queued before its id and state go into
							// status variables 8229 and 8230.
							cj_state = sim_const.ST_CJ_Queued;   //QUEUEED
							co.state = cj_state;
							co.set();
							co.Dispose();

							sv_class.set_id(8229u);
							sv_class.set_value(cjid);

							send_monitor_msg(wm_msg.WM_cjid, cjid);

							sv_class.set_id(8230u);
							sv_class.set_value(cj_state);

							rt = send_s6f11_wait(15809u);
							if (rt != 0) {
								this.error_abort("S6F11 send error CEID = CE_CJobSelected");
								break;
							}
							set_state(DshWpInfo.SOPE_CJ_READY);

							// No new message is needed to reach SOPE_CJ_READY, which in turn moves
							// on to processing start 100 ms later.
							no_wait = 1;
						}
						break;
					case DshWpInfo.SOPE_CJ_READY:
						disp_state(" Control Job Ready, 処理開始待ち");
						// Together with no_wait this passes straight into the processing sequence;
						// the loop sleeps 100 ms here and again at the top of the next pass.
						set_state(DshWpInfo.SOPE_WAIT_FOR_PROC_START);
						System.Threading.Thread.Sleep(100);
						no_wait = 1;
						break;

					case DshWpInfo.SOPE_WAIT_FOR_PROC_START:
						send_monitor_msg(wm_msg.WM_btnProcStart, 0);

						//----//作業開始
						cj_state = sim_const.ST_CJ_Executing;
						sv_class.set_id(8230u);
						sv_class.set_value(cj_state);

						disp_state(" 処理中, 処理終了待ち");

						// Events 15810, 15811, 15812, 15814 and 15815 are sent in this order; the
						// first failure aborts and skips the rest. 8228 becomes SETTINGUP before
						// 15811 and PROCESSING before 15815.
						rt = send_s6f11_wait(15810u);	//////PROC Start
						if (rt != 0) {
							this.error_abort("S6F11 send error CEID = CE_ExecBegan");
							break;
						}
						//---- CJstate = Begun
						//---- PRJstate = "SETTINGUP"

						prj_state = "SETTINGUP";
						sv_class.set_id(8228u);
						sv_class.set_value(prj_state);

						rt = send_s6f11_wait(15811u);
						if (rt != 0) {
							this.error_abort("S6F11 send error CEID = CE_PrJobSetup");
							break;
						}
						//---- PRJOB setuped

						rt = send_s6f11_wait(15812u);
						if (rt != 0) {
							this.error_abort("S6F11 send error CEID = CE_CarInAccess");
							break;
						}
						//---- CarrierAccess = InAccess

						rt = send_s6f11_wait(15814u);
						if (rt != 0) {
							this.error_abort("S6F11 send error CEID = CE_SubstInProcess");
							break;
						}
						//---- Wafer in process;

						prj_state = "PROCESSING";
						sv_class.set_id(8228u);
						sv_class.set_value(prj_state);

						rt = send_s6f11_wait(15815u);
						if (rt != 0) {
							this.error_abort("S6F11 send error CEID = CE_PrJobProcessing");
							break;
						}
						//--- prstate = "PROCESSING"

						System.Threading.Thread.Sleep(1000);

						//----//作業完了
						set_state(DshWpInfo.SOPE_WAIT_FOR_PROC_END);
						disp_state(" 処理終了");
						no_wait = 1;
						break;

					case DshWpInfo.SOPE_WAIT_FOR_PROC_END:
							send_monitor_msg(wm_msg.WM_btnProcEnd, 0);

							// Tells the monitor the direction value 2 for the current port, passed
							// as lParam.
							WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 2, port);

							load_car_access_status = 2; //inaccessed 
							sv_class.set_id(8221u);
							sv_class.set_value(load_car_access_status); //inaccessed 

							rt = send_s6f11_wait(15816u);
							if (rt != 0) {
								this.error_abort("S6F11 send error CEID = CE_SubstProcessingComplete");
								break;
							}
							//---- PROC COMPLETE 

							prj_state = "PROCCOMPLETE";
							sv_class.set_id(8228u);
							sv_class.set_value(prj_state);

							rt = send_s6f11_wait(15817u);
							if (rt != 0) {
								this.error_abort("S6F11 send error CEID = CE_ProcessingComplete");
								break;
							}
							//---- PROC COMPLETE

							prj_state = "PRJOBCOMPLETE";
							sv_class.set_id(8228u);
							sv_class.set_value(prj_state);

							// After this event 8228 holds PRJOBCOMPLETE, having passed through
							// PROCCOMPLETE for event 15817.
							rt = send_s6f11_wait(15825u);
							if (rt != 0) {
								this.error_abort("S6F11 send error CEID = CE_PrJobComplete");
								break;
							}
							////----PRJOB COMPLETE

							set_state(DshWpInfo.SOPE_PRJ_COMPLETE);
							disp_state(" PRJ COMPLETE");
							no_wait = 1;
						break;
					case DshWpInfo.SOPE_PRJ_COMPLETE:
						// The process job record is deleted by prjid before the control job is
						// marked complete.
						DshPrj proj = new DshPrj();
						proj.delete(prjid);
						proj.Dispose();

						set_state(DshWpInfo.SOPE_CJ_COMPLETE);

						no_wait = 1;
						break;

					case DshWpInfo.SOPE_CJ_COMPLETE:
						cj_state = sim_const.ST_CJ_Completed;
						sv_class.set_id(8230u);
						sv_class.set_value(cj_state);

						ControlJob cobj = new ControlJob();
						cobj.id = cjid;
						cobj.state = cj_state;
						cobj.set();

						rt = send_s6f11_wait(15826u);
						if (rt != 0) {
							error_abort("S6F11 send error CEID = CE_CJobComplete");
							break;
						}
						// no_wait stays 0 here, so the thread blocks until the next trigger and
						// message, which the next state checks for S14F11.
						set_state(DshWpInfo.SOPE_WAIT_FOR_CJ_DELETE);
						disp_state(" CJ COMPLETE, ﾎｽﾄ CJ削除要求待ち");
						break;

					case DshWpInfo.SOPE_WAIT_FOR_CJ_DELETE:
						// On S14F11 the control job record is deleted, 8230 is set to 0 and event
						// 15827 is sent.
						if (this.qmsg.code == DshWpInfo.REQ_MSG_S14F11) {
							ControlJob cobj2 = new ControlJob();
							cobj2.delete(cjid);

							cj_state = 0;
							sv_class.set_id(8230u);
							sv_class.set_value(cj_state);

							rt = send_s6f11_wait(15827u);
							if (rt != 0) {
								this.error_abort("S6F11 send error CEID = CE_CJobDeleted");
								break;
							}
							WinAPI.SendMessage(h_main, wm_msg.WM_proc_lamp, 0, 0);
							// Posts an unload request through DshWpInfo, then returns to
							// SOPE_PROC_IDLE so the next S15F13 starts a new cycle.
							DshWpInfo.send_wp_msg(DshWpInfo.ATTR_UNLOAD, DshWpInfo.REQ_UNLOAD, 0, 0,
																		 IntPtr.Zero, IntPtr.Zero);
							disp_state(" CJ 削除完了, FOUP閉待ち");

							set_state(DshWpInfo.SOPE_PROC_IDLE);
						}
						break;
				}
			}
			// The event is closed and replaced by a new one when the tool-side thread ends, so a
			// later stop of this instance still finds an event to set.
			System.Threading.AutoResetEvent old_event = trigEvent;
			trigEvent = new System.Threading.AutoResetEvent(false);
			old_event.Close();
			active_flag = 0;
		}
		/// <summary>
		/// HOST側プロセススレッド
		/// 
		/// </summary>
		private void HOST_proc_thread() {

			// Host thread: it advances on REQ_PROC and S6F11 messages. Some states are reached
			// only when the shared state read on each pass already holds them, because this thread
			// never sets them itself.
			WP_MSG.setup_proc_ce_wp_tab();

			active_flag = 1;

			int rt = 0;
			state = DshWpInfo.SOPE_PROC_IDLE;
			int no_wait = 0;

			sv_class	= new DshSV();
			car_class	= new DshCar();

			while (abort_flag == 0) {
				if (no_wait == 0) {
					trigEvent.WaitOne();

					rt = wp_func.wait_msg(ref abort_flag,
																ref msg_queue,
																ref qmsg);
					if (this.abort_flag != 0)  break;
				}
				else {
					//msg_queue が temporary state の時
					//スレッドのトリガなしで　時間経過させて動かす
					System.Threading.Thread.Sleep(100);
				}
				no_wait = 0;
				state = DshWpInfo.get_proc_state();
				switch (state) {
					case DshWpInfo.SOPE_PROC_IDLE:

						// REQ_PROC starts the host cycle; send_rcp_info sends the recipe, and a
						// negative result ends the thread.
						if (this.qmsg.code == DshWpInfo.REQ_PROC) {

							WinAPI.SendMessage(h_main, wm_msg.WM_proc_lamp, 1, 0);

							port = DshWpInfo.get_port();

							carid = DshWpInfo.get_carid();
							send_monitor_pt_dock("", "", carid);

							OutLog("Proc carid=" + carid);
							rcpid = DshWpInfo.get_rcpid();
							sv_class.set_id(8226u);
							sv_class.set_value(rcpid);

							send_monitor_msg(wm_msg.WM_rcpid, rcpid);

							rt = send_rcp_info();
							if (rt < 0) {
								this.abort_flag = 1;
								break;
							}

							set_state(DshWpInfo.SOPE_PPID_READY);
							disp_state(" Process Program Ready, ﾎｽﾄ Process Job待ち");
							System.Threading.Thread.Sleep(100);
							// Passes straight into SOPE_PPID_READY, whose case does not test qmsg,
							// so the process job is sent with no further trigger.
							no_wait = 1;
						}
						break;

					case DshWpInfo.SOPE_PPID_READY:
						prjid = DshWpInfo.get_prjid();

						sv_class.set_id(8227u);
						sv_class.set_value(prjid);

						send_monitor_msg(wm_msg.WM_prjid, prjid);

						// The state becomes SOPE_PRJ_READY before S16F11 is sent, so if the send
						// fails the thread stops with this state already recorded.
						set_state(DshWpInfo.SOPE_PRJ_READY);
						rt = send_prj_info();
						if (rt < 0) {
							this.abort_flag = 1;
							break;
						}

						prj_state = "PRJOBPOOLED";
						sv_class.set_id(8228u);
						sv_class.set_value(prj_state);

						System.Threading.Thread.Sleep(10);
						disp_state(" Process Job Ready, ﾎｽﾄ Control Job待ち");
						break;

					case DshWpInfo.SOPE_PRJ_READY:
						// The host reads the control job id and marks that job queued when an
						// S6F11 message arrives, then sends S14F9 through send_cj_info.
						if (this.qmsg.code == DshWpInfo.REQ_MSG_S6F11) {
							cjid = DshWpInfo.get_cjid();

							ControlJob cobj = new ControlJob(cjid);
							cobj.get();
							cj_state = sim_const.ST_CJ_Queued;   //QUEUEED
							cobj.state = cj_state;
							cobj.set();
							cobj.Dispose();

							sv_class.set_id(8229u);
							sv_class.set_value(cjid);

							send_monitor_msg(wm_msg.WM_cjid, cjid);

							rt = send_cj_info();
							if (rt < 0) {
								this.abort_flag = 1;
								break;
							}

							sv_class.set_id(8230u);
							sv_class.set_value(cj_state);

							set_state(DshWpInfo.SOPE_CJ_READY);
							disp_state(" Control Job Ready");
						}
						break;

					case DshWpInfo.SOPE_CJ_READY:
						// These cases only update the monitor text; the state does not change
						// here.
						if (this.qmsg.code == DshWpInfo.REQ_MSG_S6F11) {
							disp_state(" Control Job Ready, 処理開始待ち");
						}
						break;

					case DshWpInfo.SOPE_WAIT_FOR_PROC_START:
						// Sets 8230 to executing and moves to SOPE_WAIT_FOR_PROC_END on the next
						// S6F11 message; no event is sent from the host side.
						if (this.qmsg.code == DshWpInfo.REQ_MSG_S6F11) {

							//----//作業開始
							send_monitor_msg(wm_msg.WM_btnProcStart, 0);

							cj_state = sim_const.ST_CJ_Executing;
							sv_class.set_id(8230u);
							sv_class.set_value(cj_state);

							disp_state(" 処理中, 処理終了待ち");

							set_state(DshWpInfo.SOPE_WAIT_FOR_PROC_END);

							prj_state = "SETTINGUP";
							sv_class.set_id(8228u);
							sv_class.set_value(prj_state);

							// SETTINGUP is written and at once replaced, so 8228 holds PROCESSING
							// when this case ends.
							prj_state = "PROCESSING";
							sv_class.set_id(8228u);
							sv_class.set_value(prj_state);
						}
						break;

					case DshWpInfo.SOPE_WAIT_FOR_PROC_END:
						if (this.qmsg.code == DshWpInfo.REQ_MSG_S6F11) {
							disp_state(" 処理終了");

							send_monitor_msg(wm_msg.WM_btnProcEnd, 1);

							WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 2, port);

							load_car_access_status = 2; //inaccessed 
							sv_class.set_id(8221u);
							sv_class.set_value(load_car_access_status); //inaccessed

							prj_state = "PROCCOMPLETE";
							sv_class.set_id(8228u);
							sv_class.set_value(prj_state);

							// 8228 ends as PRJOBCOMPLETE after briefly holding PROCCOMPLETE; the
							// state then becomes SOPE_PRJ_COMPLETE.
							prj_state = "PRJOBCOMPLETE";
							sv_class.set_id(8228u);
							sv_class.set_value(prj_state);

							set_state(DshWpInfo.SOPE_PRJ_COMPLETE);
						}
						break;

					case DshWpInfo.SOPE_PRJ_COMPLETE:
						if (this.qmsg.code == DshWpInfo.REQ_MSG_S6F11) {
							disp_state(" PRJ COMPLETE");
						}
						break;

					case DshWpInfo.SOPE_CJ_COMPLETE:
						// Marks the control job completed, then sends the S14F11 delete request 20
						// ms later; a negative result ends the thread.
						if (this.qmsg.code == DshWpInfo.REQ_MSG_S6F11) {
							cj_state = sim_const.ST_CJ_Completed;
							sv_class.set_id(8230u);
							sv_class.set_value(cj_state);

							ControlJob cobj2 = new ControlJob();
							cobj2.get(cjid);
							cobj2.state = cj_state;
							cobj2.set();

							System.Threading.Thread.Sleep(20);
							rt = send_cj_delete();
							if (rt < 0) {
								this.abort_flag = 1;
								break;
							}
							cobj2.Dispose();
							disp_state(" CJ COMPLETE, ﾎｽﾄ CJ削除要求待ち");
						}
						break;

					case DshWpInfo.SOPE_WAIT_FOR_CJ_DELETE:
						// Clears 8230, turns the lamp off, posts the unload request and returns to
						// SOPE_PROC_IDLE.
						if (this.qmsg.code == DshWpInfo.REQ_MSG_S6F11) {
							ControlJob cobj3 = new ControlJob();

							cj_state = 0;

							sv_class.set_id(8230u);
							sv_class.set_value(cj_state);

							WinAPI.SendMessage(h_main, wm_msg.WM_proc_lamp, 0, 0);

							DshWpInfo.send_wp_msg(DshWpInfo.ATTR_UNLOAD, DshWpInfo.REQ_UNLOAD, 0, 0,
																		 IntPtr.Zero, IntPtr.Zero);

							disp_state(" CJ 削除完了, FOUP閉待ち");

							set_state(DshWpInfo.SOPE_PROC_IDLE);
						}
						break;

				}
			}

			// Unlike the equipment thread, this one leaves trigEvent open when it ends.
			active_flag = 0;

		}
		/// <summary>
		/// Sends the event, waits for the send to finish and logs the event's name with the result.
		/// It returns the sender's error code, where 0 means success.
		/// </summary>
		private int send_s6f11_wait(uint ceid) {
			DshS6F11Send sn = new DshS6F11Send();
			int ercd = sn.send_wait(ceid);
			DshCE cs = new DshCE(ceid);

			if (ercd == 0) {
				OutLog("  s6f11 ceid=" + ceid.ToString() + "  " + cs.name);
			}
			else {
				OutLog("  s6f11 send error ei=" + ercd.ToString() 
								+ " ceid=" + ceid.ToString() +"  " + cs.name);
			}
			cs.Dispose();

			return ercd;
		}
		private void send_monitor_msg(int wm, int wPar) {
			WinAPI.SendMessage(h_monitor, wm, wPar, 0);
		}
		private void send_monitor_msg(int wm, string wPar) {
			// SendMessage returns only after the monitor has handled the message, so freeing the
			// ANSI copy right afterwards is done after its use.
			IntPtr p0 = Marshal.StringToCoTaskMemAnsi(wPar);
			WinAPI.SendMessage(h_monitor, wm, p0, 0);
			Marshal.FreeCoTaskMem(p0);
		}
		/// <summary>
		/// The three texts are sent one after another, each with the port number as lParam so that
		/// the monitor can pick the port's fields.
		/// </summary>
		private void send_monitor_pt_dock(string pt_txt, string dock_txt, string work_txt) {
			IntPtr p0 = Marshal.StringToCoTaskMemAnsi(pt_txt);
			WinAPI.SendMessage(h_monitor, wm_msg.WM_txtPt, p0, port);
			Marshal.FreeCoTaskMem(p0);

			p0 = Marshal.StringToCoTaskMemAnsi(dock_txt);
			WinAPI.SendMessage(h_monitor, wm_msg.WM_txtDock, p0, port);
			Marshal.FreeCoTaskMem(p0);

			p0 = Marshal.StringToCoTaskMemAnsi(work_txt);
			WinAPI.SendMessage(h_monitor, wm_msg.WM_txtWork, p0, port);
			Marshal.FreeCoTaskMem(p0);
		}
		private void disp_state(string str) {
			// A monitor state of -1 suppresses state text.
			if (DshWpInfo.get_monitor_state() == -1) return;
			IntPtr p0 = Marshal.StringToCoTaskMemAnsi(str);
			WinAPI.SendMessage(h_monitor, wm_msg.WM_state, p0, 0);
			Marshal.FreeCoTaskMem(p0);
		}

		private void OutLog(string str) {
			formMain.fm.OutLog(str + "\n");
		}
		/// <summary>
		/// Reads the recipe id for DshWpInfo.job_index into a 256-byte native buffer, loads that
		/// recipe for eqid and sends it by S15F13. A nonzero rmack turns the result into -1;
		/// otherwise the send_wait code is returned as is.
		/// </summary>
		private int send_rcp_info() {
			OutLog("===== send_s15f13_info() ");
			IntPtr a5 = Marshal.AllocCoTaskMem(256);
			int rt = job_list.JOB_get_rcpid(DshWpInfo.job_index, a5);
			if (rt < 0) {
				OutLog("  !! rcpid not get");
				MessageBox.Show("  !! rcpid not found");
				Marshal.FreeCoTaskMem(a5);
				return -1;
			}
			rcpid = Marshal.PtrToStringAnsi(a5);
			Marshal.FreeCoTaskMem(a5);

			DshRecipe cp = new DshRecipe(eqid);
			rt = cp.get(rcpid);
			if (rt < 0) {
				OutLog("  !! rcpid not found");
				return -1;
			}

			// Built on the recipe object loaded above.
			PrilavelS15F13Send sn = new PrilavelS15F13Send(eqid, 0, ref cp);

			rsp_s15f13 = new RecipeResponse();	// a new one each send, as each is disposed below
			rt = sn.send_wait(ref rsp_s15f13);
			if (rt == 0) {
				// On a completed send, any nonzero rmack is treated as a refusal.
				if (rsp_s15f13.rmack != 0) {
					OutLog("  !! S15F13 rmack = " + rsp_s15f13.ToString());
					rt = -1;
				}
				rsp_s15f13.Dispose();
			}
			if (rt < 0) {
				OutLog("  !! S15F13 Send error");
			}

			cp.Dispose();
			sn.Dispose();
			return rt;
		}
		/// <summary>
		/// Same pattern as send_rcp_info for the process job: the id is read from job_list, the job
		/// is loaded, then S16F11 is sent and its reply checked.
		/// </summary>
		private int send_prj_info() {
			IntPtr a5 = Marshal.AllocCoTaskMem(256);
			OutLog("  send_prj_info() DshWpInfo.job_index=" + DshWpInfo.job_index.ToString());
			int rt = job_list.JOB_get_prjid(DshWpInfo.job_index, a5);
			if (rt < 0) {
				OutLog("  !! prjid not get");
				Marshal.FreeCoTaskMem(a5);
				MessageBox.Show("  !! prjid not found");
				return -1;
			}
			prjid = Marshal.PtrToStringAnsi(a5);
			Marshal.FreeCoTaskMem(a5);

			DshPrj po = new DshPrj(eqid);
			rt = po.get(prjid);
			if (rt < 0) {
				OutLog("  !! prjid not found");
				MessageBox.Show("  !! prjid not found-2");
				return -1;
			}
			PrilavelS16F11Send sn = new PrilavelS16F11Send(eqid, ref po);
			s16f11_rsp = new DshS16Rsp();		// a new one each send, as each is disposed below
			rt = sn.send_wait(ref s16f11_rsp);
			sn.Dispose();

			if (rt == 0) {
				// Here success needs acka equal to 1: a reply with acka 0 gives -1, and acka 1
				// keeps rt at 0.
				if (!(s16f11_rsp.acka == 1)) {
					OutLog("  !! S16F11 acka error");
					rt = -1;
				}
				s16f11_rsp.Dispose();
			}
			else {
				OutLog("  !! S16F11 Send error");
			}
			po.Dispose();
			sn.Dispose();
			return rt;
		}
		/// <summary>
		/// Sends S14F9 for the control job read from job_list at job_index; any failure, missing id
		/// or nonzero objack gives -1.
		/// </summary>
		private int send_cj_info() {
			IntPtr a5 = Marshal.AllocCoTaskMem(256);
			OutLog("  send_cj_info() DshWpInfo.job_index=" + DshWpInfo.job_index.ToString());
			int rt = job_list.JOB_get_cjid(DshWpInfo.job_index, a5);
			if (rt < 0) {
				Marshal.FreeCoTaskMem(a5);
				OutLog("  !! cjid not get");
				MessageBox.Show("  !! cjid not found");
				return -1;
			}
			cjid = Marshal.PtrToStringAnsi(a5);
			Marshal.FreeCoTaskMem(a5);

			ControlJob cobj = new ControlJob(eqid);
			rt = cobj.get(cjid);
			if (rt < 0) {
				OutLog("!! objid  not found");
				MessageBox.Show("  !! cjid not found");
				return -1;
			}

			s14f9_rsp = new ControlJobResponse();
			// attr_count is captured before the S14F9 sender is built and written back after the
			// send.
			int ac_bk = cobj.attr_count;
			PrilavelS14F9Send sn = new PrilavelS14F9Send(eqid, ref cobj);
			rt = sn.send_wait(ref s14f9_rsp);

			cobj.Dispose();
			sn.Dispose();

			if (rt == 0) {
				if (s14f9_rsp.objack != 0) {
					OutLog("  S14F9 objack error");
					rt = -1;
				}
				s14f9_rsp.Dispose();
			}
			else {
				OutLog("  !! S14F9 Send error");
			}
			cobj.attr_count = ac_bk;
			// Folds every nonzero send code into -1, so callers need only test for a negative
			// value.
			return (rt == 0) ? 0 : -1;
		}
		/// <summary>
		/// Same steps as send_cj_info but sends S14F11, and it re-reads cjid from job_list before
		/// sending.
		/// </summary>
		private int send_cj_delete() {
			IntPtr a5 = Marshal.AllocCoTaskMem(256);
			OutLog("  send_cj_delete() DshWpInfo.job_index=" + DshWpInfo.job_index.ToString());
			int rt = job_list.JOB_get_cjid(DshWpInfo.job_index, a5);
			if (rt < 0) {
				Marshal.FreeCoTaskMem(a5);
				OutLog("  !! cjid not get");
				MessageBox.Show("  !! cjid not found");
				return -1;
			}
			cjid = Marshal.PtrToStringAnsi(a5);
			Marshal.FreeCoTaskMem(a5);

			ControlJob cobj = new ControlJob(eqid);
			rt = cobj.get(cjid);
			if (rt < 0) {
				OutLog("!! objid  not found");
				MessageBox.Show("  !! cjid not found");
				return -1;
			}

			s14f11_rsp = new ControlJobResponse();
			int ac_bk = cobj.attr_count;
			PrilavelS14F11Send sn = new PrilavelS14F11Send(eqid, ref cobj);
			rt = sn.send_wait(ref s14f11_rsp);

			cobj.Dispose();
			sn.Dispose();

			if (rt == 0) {
				if (s14f11_rsp.objack != 0) {
					OutLog("  S14F11 objack error");
					rt = -1;
				}
				s14f11_rsp.Dispose();
			}
			else {
				OutLog("  !! S14F11 Send error");
			}
			cobj.attr_count = ac_bk;
			return (rt == 0) ? 0 : -1;
		}

	}
}

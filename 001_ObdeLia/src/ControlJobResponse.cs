using System;
namespace ObdeLia
{
	/*!
	 * \brief GEM 클래스 S14F9 응답 
	 * 
	 * GEM 클래스 S14F9 명령 대한 응답 클래스
	 */
	public class ControlJobResponse : IDisposable
	{
		/*! S14F9에 대한 Return 값 */
		public int objack = 0;
		/*! S14F10 응답 과정에서 발생한 에러타입의 총수 */
		public int count = 0;
		/*! S14F10 응답 과정에서 발생한 에러타입의 내용 */
		public PrilavelObjError[] list;

		/*! CJ정보 설정 */
		public ControlJob cj_class;
		/*! 등록문자열 */
		public string objspec;

		/*!
		 * \brief 기본 생성자 
		 */
		public ControlJobResponse()
		{
			new_up();
		}

		/*!
		 * \brief 제어작업 생성에 대한 생성자 
		 */
		public ControlJobResponse(ControlJob cj_class,int objack)
		{
			this.cj_class = new ControlJob();
			if (cj_class != null)
				cj_class.copy(ref this.cj_class);
			this.objack = objack;
			new_up();
		}

		/*!
		 * \brief 임의의 생성자 
		 */
		public ControlJobResponse(string objspec,int objack)
		{
			this.objack = objack;
			this.objspec = objspec;
			new_up();
		}

		~ControlJobResponse()
		{
			Dispose();

			PrilavelDebug.OutLogN( 78 , -1 );
		}

		bool disposed = false;

		public void Dispose() 
		{
			if (!disposed)
			{
				if ( cj_class != null )
				{
					cj_class.Dispose();
					cj_class = null;
				}

				// Disposes only the first count entries of list.
				for (int i=0; i<count; i++)
				{
					list[i].Dispose();
				}
				count = 0;

				GC.SuppressFinalize(this);
				disposed = true;

				PrilavelDebug.OutLogN( 78 , 0 );
			}
		}

		void new_up()
		{
			PrilavelDebug.OutLogN( 78 , 1 );
		}
		public static void reset_count()
		{
			PrilavelDebug.reset_trace_count( 78 );
		}
		public static int get_trace_count( ref int nc , ref int dc , ref int fc )
		{
			return PrilavelDebug.get_trace_count( 78 , ref nc , ref dc , ref fc );
		}

		public void clear()
		{
			// cj_class is kept but emptied rather than replaced.
			if ( cj_class != null ) cj_class.clear();

			for (int i=0; i<count; i++) 
				list[i].free();
			count = 0;
     
			// After clear, list is a zero-length array rather than null, so add_error can grow it.
			Array.Resize(ref list , 0);
		}

		/*! 정보들을 설정한다. */
		public void init_set(ControlJob cj_class)
		{
			if (cj_class == null) 
				cj_class = new ControlJob();
			clear();
			cj_class.copy(ref this.cj_class);
		}

		/*! 정보들을 설정한다. */
		public void init_set(ControlJob cj_class,int objack)
		{
			// This overload requires a non-null cj_class argument; only the held copy is created
			// when missing.
			if (this.cj_class == null) 
				this.cj_class = new ControlJob();
			clear();
			cj_class.copy(ref this.cj_class);
			this.objack = objack;
		}

		/*! 정보들을 설정한다. */
		public void init_set(ControlJob cj_class,string objspec,int objack)
		{
			if (cj_class == null) 
				cj_class = new ControlJob();
			clear();
			cj_class.copy(ref this.cj_class);
			this.objspec = objspec;
			this.objack = objack;
		}

		/*! 정보들을 설정한다. */
		public void init_set(string objspec,int objack)
		{
			if (cj_class == null) 
				cj_class = new ControlJob();
			clear();
			this.objspec = objspec;
			this.objack = objack;
		}

		// S14F10 응답 끝에 부가적으로 첨부된 에러 타입 갯수를 확인한다.
		public void set_count(int count)
		{
			this.count = count;
			// Replaces list with count empty slots. The entries are filled afterwards by
			// copy_err_list.
			list = new PrilavelObjError[count];
		}

		/* S14F10 응답 끝 첨부된 에러 리스트를 바탕으로 에러 배열에 에러 정보들을 순서대로 채운다. */
		public void add_error(int code,string text)
		{
			// Grows list by one slot per call. For example, count 2 gives length 3, and the new
			// error goes into slot 2.
			Array.Resize(ref list , count+1);
			list[count++] = new PrilavelObjError(code,text);
		}
	}
}

/*
 * Stand-in for USER32.dll (Windows), which Mono cannot load: SendMessage only.
 * It runs the window procedure of the WinForms window hWnd on that window's thread
 * (Control.Invoke of a delegate to XplatUI.SendMessage, through the embedding API of the
 * running mono) and returns its result once the window has handled the message.
 * Built by stubs/Stubs.targets as libUSER32.so.
 */
#include <stdint.h>
#include <pthread.h>
#include <mono/metadata/appdomain.h>
#include <mono/metadata/class.h>
#include <mono/metadata/image.h>
#include <mono/metadata/object.h>
#include <mono/metadata/reflection.h>

/* exported by mono but missing from its installed headers */
void *mono_threads_enter_gc_unsafe_region(void **stackdata);
void mono_threads_exit_gc_unsafe_region(void *cookie, void **stackdata);

static MonoClass *msg_class;
static MonoMethod *from_handle, *invoke;
static uint32_t send_delegate;

static void init(void)
{
	MonoDomain *domain = mono_domain_get();
	MonoImage *swf = mono_image_loaded("System.Windows.Forms");
	MonoClass *xplatui = mono_class_from_name(swf, "System.Windows.Forms", "XplatUI");
	MonoClass *wndproc = mono_class_from_name(swf, "System.Windows.Forms", "XplatUIDriver/WndProc");
	MonoClass *control = mono_class_from_name(swf, "System.Windows.Forms", "Control");
	MonoClass *delegate = mono_class_from_name(mono_get_corlib(), "System", "Delegate");
	void *args[2], *stackdata, *cookie = mono_threads_enter_gc_unsafe_region(&stackdata);

	args[0] = mono_type_get_object(domain, mono_class_get_type(wndproc));
	args[1] = mono_method_get_object(domain, mono_class_get_method_from_name(xplatui, "SendMessage", 4), xplatui);
	send_delegate = mono_gchandle_new(mono_runtime_invoke(mono_class_get_method_from_name(delegate, "CreateDelegate", 2), NULL, args, NULL), 0);
	msg_class = mono_class_from_name(swf, "System.Windows.Forms", "Msg");
	from_handle = mono_class_get_method_from_name(control, "FromHandle", 1);
	invoke = mono_class_get_method_from_name(control, "Invoke", 2);
	mono_threads_exit_gc_unsafe_region(cookie, &stackdata);
}

intptr_t SendMessage(intptr_t hwnd, int msg, intptr_t wp, intptr_t lp)
{
	static pthread_once_t once = PTHREAD_ONCE_INIT;
	MonoDomain *domain = mono_domain_get();
	MonoObject *ctl, *res = NULL, *exc = NULL;
	MonoArray *args;
	intptr_t ret = 0;
	void *p[2], *stackdata, *cookie;

	pthread_once(&once, init);	/* waits outside the unsafe region, so a collection can go on meanwhile */
	cookie = mono_threads_enter_gc_unsafe_region(&stackdata);
	p[0] = &hwnd;
	ctl = mono_runtime_invoke(from_handle, NULL, p, NULL);
	if (ctl) {
		args = mono_array_new(domain, mono_get_object_class(), 4);
		mono_array_setref(args, 0, mono_value_box(domain, mono_get_intptr_class(), &hwnd));
		mono_array_setref(args, 1, mono_value_box(domain, msg_class, &msg));
		mono_array_setref(args, 2, mono_value_box(domain, mono_get_intptr_class(), &wp));
		mono_array_setref(args, 3, mono_value_box(domain, mono_get_intptr_class(), &lp));
		p[0] = mono_gchandle_get_target(send_delegate);
		p[1] = args;
		res = mono_runtime_invoke(invoke, ctl, p, &exc);
	}
	if (res && !exc)
		ret = *(intptr_t *)mono_object_unbox(res);
	mono_threads_exit_gc_unsafe_region(cookie, &stackdata);
	return ret;
}

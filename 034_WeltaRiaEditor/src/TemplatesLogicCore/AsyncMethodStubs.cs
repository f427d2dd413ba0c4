/*
 * Delegate shapes for parameterless or single-input calls, with or without a return value.
 */
namespace WeltaRiaEditor.TemplatesLogicCore
{
	public delegate TOutput AsyncMethodCall<TOutput>();
	public delegate TOutput AsyncMethodCall<TOutput, TInput>(TInput input);

	public delegate void AsyncVoidMethodCall();
	public delegate void AsyncVoidMethodCall<TInput>(TInput input);
}

/*
 * HTTP verb choice: get is 0 and the default, post is 1.
 */
namespace Sony.CALLALIO.CGIWrapper
{
	public enum HTTP_METHOD
	{
		HTTP_METHOD_get,
		HTTP_METHOD_post
	}
}

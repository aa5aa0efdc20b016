// Stand-in for the Symbol SDK's Symbol.Results: the outcome of a read.
namespace Symbol
{
	public enum Results
	{
		SUCCESS = 0
	}
}

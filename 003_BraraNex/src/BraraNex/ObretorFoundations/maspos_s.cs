namespace BraraNex.ObretorFoundations
{
	/// <summary>Login information of the user; GlobalSetting only holds it.</summary>
	public class maspos_s
	{
	}
}

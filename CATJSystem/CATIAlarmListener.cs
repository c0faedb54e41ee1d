// Part of the maker's framework (com.quavanex.catjsystem), used by 016/021/024.
namespace com.quavanex.catjsystem
{
	/// <summary>Called back by <see cref="CATAlarmManager"/> when its delay has passed.</summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface CATIAlarmListener
	{
		void alarm();
	}
}

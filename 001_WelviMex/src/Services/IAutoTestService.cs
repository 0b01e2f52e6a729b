/*
 * Runs one test per motor axis and reports through a progress callback.
 */
namespace WelviMex.Services
{
	public interface IAutoTestService
	{
		void TestRail(AutoTestProgressDelegate progress);
		void TestTeta(AutoTestProgressDelegate progress);
		void TestPhi(AutoTestProgressDelegate progress);
	}
}

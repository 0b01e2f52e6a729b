/*
 * Exposes a device's last command, its arguments and error flag, plus a raw ping and a metrics
 * fill.
 */
namespace MidaTra
{
    public interface IZalvariaDeviceExtension
    {
        string LastCommand { get; }
        object[] LastCommandArguments { get; }
        bool LastCommandInError { get; }

        bool RawPing(int timeout = 0);

        void FillMetrics(ZalvariaDeviceMetrics metrics);
    }
}

/*
 * Declares an exporter class that holds no state and defines no behaviour.
 */
namespace Welvoro.Comm.Utils
{
    public class Exporter
    {
        public Exporter()
        {
        }
    }
}

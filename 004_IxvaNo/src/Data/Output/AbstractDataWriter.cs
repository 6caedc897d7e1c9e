/*
 * Base for writers that send a DataModel to Destination; DataModel.Write hands itself to the
 * subclass's Write.
 */
using IxvaNo.Data.Model;

namespace IxvaNo.Data.Output
{
    public abstract class AbstractDataWriter
    {
        public string Destination { get; set; }

        protected AbstractDataWriter(string destination)
        {
            Destination = destination;
        }

        public abstract bool Write(DataModel model);
    }
}

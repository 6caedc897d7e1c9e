using AlveZa;

namespace MeldeNor.SnifferTests.Ui.Utilities
{
    /// <summary>
    /// Writes text or byte content to a named file and reads a file back by name.
    /// </summary>
    public interface IFileHandler
    {
        void WriteFile(string fileName, string content);
        void WriteFile(string fileName, byte[] content);
        BeltaDorFile GetFile(string fileName);
        /// <summary>Takes in one file the engine sent.</summary>
        void Process(BeltaDorFile file);
        /// <summary>Takes in a set of files the engine sent.</summary>
        void Process(BeltadorFileCollection files);
        void RequestAllHMIFiles();
        void RequestSpecificFile(string fileName);
    }
} 

/*
 * Base for repositories that hold sniffer tests keyed by Id and reconcile them with freshly loaded
 * sets. MergeTests updates or adds each incoming test, then drops any held test whose Id is
 * absent. Update keeps existing instances, so references to them stay valid.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Threading.Tasks;
using MeldeNor.Utilities.Extensions;
using System.Collections.Concurrent;
using System.Collections.ObjectModel;

namespace MeldeNor.SnifferTests
{
    public abstract class SnifferTestRepoBase : ObservableConcurrentDictionary<long, SnifferTest>, INotifyPropertyChanged
    {
        public abstract void Save();
        public abstract void Load();
        public abstract Task LoadImage(SnifferTest test);

        /// <summary>
        /// Declared with new, so OnPropertyChanged raises only this event and not the inherited
        /// member of the same name.
        /// </summary>
        public new event PropertyChangedEventHandler PropertyChanged;

        public new void Add(SnifferTest test) => base.Add(test.Id, test);
        
        public void Update(SnifferTest test)
        {
            if (ContainsKey(test.Id))
            {
                // Fields are copied into the held instance instead of replacing it, and the
                // incoming test's points replace the held collection.
                var ourTest = this[test.Id];
                ourTest.Name = test.Name;
                ourTest.Unit = test.Unit;
                ourTest.GlobalLeakRate = test.GlobalLeakRate;
                    
                ourTest.TouchImage();
                SnifferTestRepoBase.MergePoints(ourTest, test.Points);
            }
            else base.Add(test.Id, test);
        }

        // Compares a set of tests for differences and applies to existing tests
        public static void MergeTests(SnifferTestRepoBase repo, IDictionary<long, SnifferTest> tests)
        {
            // Add the new tests to local list if they don't exist
            foreach (var (_, test) in tests)
                repo.Update(test);

            // Remove any tests that are not in the new set.
            foreach (var (id, test) in repo)
            {
                if (!tests.ContainsKey(id))
                    repo.Remove(test.Id);
            }
        }

        public static void MergePoints(SnifferTest test, IEnumerable<SnifferPoint> pointsNew)
        {
            // A new collection replaces the old one, so handlers attached to the previous
            // collection see none of the new points.
            test.Points = new ObservableCollection<SnifferPoint>(pointsNew);
        }

        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            PropertyChanged?.Invoke(this, eventArgs);
        }
    }
}

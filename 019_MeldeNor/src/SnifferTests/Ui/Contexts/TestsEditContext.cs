/*
 * A view model for the test list editor. It holds the repo and the selected test and point, and
 * exposes commands that change the repo in memory and then write the whole repo with Save on a
 * background task. Add, duplicate, edit and delete undo their change when that save throws. The
 * repo load is queued on the dispatcher from the constructor, and TestsRepo must be set before
 * SelectedTest is assigned because that setter checks the value against the repo. Cut, copy and
 * paste move a test through the clipboard as XML.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Input;
using MeldeNor.SnifferTests.Ui.Utilities;
using PropertyChanged;

namespace MeldeNor.SnifferTests.Ui.Contexts
{
    [SuppressPropertyChangedWarnings]
    public class TestsEditContext : INotifyPropertyChanged
    {
        private SnifferTestRepoBase _testsRepo;
        public TestPointDropTarget TestPointDropTarget { get; set; }
        public ICommand AddTest { get; set; }
        public ICommand EditTest { get; set; }
        public ICommand DeleteTest { get; set; }
        public ICommand DuplicateTest { get; set; }

        private SnifferTest _selectedTest = null;
        private SnifferPoint _selectedPoint = null;
        private bool _globalRateEnabled;

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// A value matching no test in the repo, null included, selects the repo's first test
        /// instead, or null when the repo is empty. So clearing the selection after a delete or a
        /// failed add lands on the first remaining test.
        /// </summary>
        public SnifferTest SelectedTest
        {
            get => _selectedTest;
            set
            {
                if (Equals(_selectedTest, value))
                {
                    return;
                }

                // if an external source has picked a test that isn't in this repo yet.
                // usually this would mean setting to null, but it is possible if manually set to a different value
                if (TestsRepo.Values.All((x) => x != value))
                {
                    _selectedTest = TestsRepo.Values.FirstOrDefault();
                }
                else
                {
                    _selectedTest = value;
                }

                NotifyOfChange("SelectedTest");
            }
        }

        public SnifferPoint SelectedPoint
        {
            get => _selectedPoint;
            set
            {
                if (Equals(_selectedPoint, value))
                {
                    return;
                }
                _selectedPoint = value;
                NotifyOfChange("SelectedPoint");
            }
        }

        /// <summary>
        /// Falls back to localhost and port 19336 when the repo is not an HTTP repo, otherwise uses
        /// that repo's host and port. The caller appends a test Id to the returned prefix.
        /// </summary>
        public string TestImageUrlPrefix
        {
            get
            {
                var httpRepo = this.TestsRepo as SnifferTestHttpRepo;
                var hostname = httpRepo?.Hostname ?? "localhost";
                var port = httpRepo?.Port ?? 19336;
                return $"http://{hostname}:{port}/SnifferTestsImageGet?Id=";
            }
        }

        /// <summary>
        /// Setting it raises no PropertyChanged. TestPointDropTarget is built from the repo at
        /// construction and is not rebuilt here.
        /// </summary>
        public SnifferTestRepoBase TestsRepo
        {
            get => _testsRepo;
            set
            {
                if (Equals(_testsRepo, value))
                {
                    return;
                }

                _testsRepo = value;
            }
        }

        public ICommand TestClicked { get; set; }
        
        public ICommand CutTest { get; set; }
        public ICommand CopyTest { get; set; }
        public ICommand PasteTest { get; set; }

        /// <summary>
        /// Read only when opening the edit window, which receives it.
        /// </summary>
        private bool GlobalRateEnabled
        {
            get => _globalRateEnabled;
            set
            {
                if (_globalRateEnabled == value)
                {
                    return;
                }
                _globalRateEnabled = value;
            }
        }

        public TestsEditContext(SnifferTestRepoBase repo, bool globalRateEnabled)
        {
            TestsRepo = repo;
            TestPointDropTarget = new TestPointDropTarget(TestsRepo);
            GlobalRateEnabled = globalRateEnabled;

            // fire and forget on the UI thread, where the bound list takes the repo's changes;
            // a failed load is only written to the console
            System.Windows.Threading.Dispatcher.CurrentDispatcher.BeginInvoke(new Action(() =>
            {
                try
                {
                    TestsRepo.Load();
                }
                catch (Exception e)
                {
                    Console.WriteLine(e);
                }
            }));

            // The second lambda of each command is its availability check. Editing, deleting,
            // duplicating, cutting and copying need a selected test, and pasting needs clipboard
            // text that parses as a test.
            AddTest = new RelayCommand((_) =>
            {
                HandleAddTest();
            });
            EditTest = new RelayCommand((_) =>
            {
                HandleEditTest();
            }, (_) => SelectedTest != null);
            DeleteTest = new RelayCommand((_) =>
            {
                HandleDeleteTest();
            }, (_) => SelectedTest != null);
            DuplicateTest = new RelayCommand((_) =>
            {
                HandleDuplicateTest();
            }, (_) => SelectedTest != null);

            CutTest = new RelayCommand((_) =>
            {
                HandleCutTest();
            }, (_) => SelectedTest != null);
            CopyTest = new RelayCommand((_) =>
            {
                HandleCopyTest();
            }, (_) => SelectedTest != null);
            PasteTest = new RelayCommand((_) =>
            {
                HandlePasteTest();
            }, (_) => Clipboard.ContainsText() &&
                      SnifferTest.TryFromXml(Clipboard.GetText(), out var _));


            // Forwards to the SelectedTest setter, so a test outside the repo falls back to the
            // first one.
            TestClicked = new RelayCommand<SnifferTest>((test) =>
            {
                SelectedTest = test;
            });
        }

        /// <summary>
        /// Clones the selection, then gives it a fresh Id from the milliseconds between
        /// SnifferTest.Epoch and the current UTC time, plus a free copy name. The new test is added
        /// and selected before saving. If the save throws, the test is removed, the selection is
        /// reset and the exception is rethrown out of this async void method.
        /// </summary>
        private async void HandleDuplicateTest()
        {
            var duplicated = SelectedTest.Clone();

            duplicated.Id = (long)(DateTime.Now.ToUniversalTime() - SnifferTest.Epoch).TotalMilliseconds;

            // Insert whole number after "(Copy" until the name doesn't exist anymore in tests
            string generateSuffix(int index) => index == 0 ? " (Copy)" : $" (Copy {index})";
            // Any trailing copy suffix is stripped first, then suffixes are tried in order. For
            // example, duplicating 'Probe (Copy)' while 'Probe (Copy)' exists gives 'Probe (Copy
            // 1)', or the next free number.
            duplicated.Name = Enumerable.Range(0, int.MaxValue)
                .Select(generateSuffix)
                .Select((suffix) => $"{Regex.Replace(duplicated.Name, @" \(Copy( \d+)?\)$", "")}{suffix}")
                .First((name) => TestsRepo.Values.All(x => x.Name != name));
            
            TestsRepo.Add(duplicated);
            SelectedTest = duplicated;

            try
            {
                await TestsRepoSave();
            }
            catch (Exception)
            {
                TestsRepo.Remove(duplicated.Id);
                SelectedTest = null;
                throw;
            }
        }

        /// <summary>
        /// Picks the first name 'New test n', from n = 1, that no test has when case is ignored;
        /// tests with a null name never match. The test is added and selected before the save,
        /// taken out again if the save throws, and the exception is rethrown.
        /// </summary>
        public async void HandleAddTest()
        {
            int nameOffset = 1;
            while (TestsRepo.Any((x) => x.Value.Name?.Equals("New test " + nameOffset, StringComparison.InvariantCultureIgnoreCase) ?? false))
            {
                nameOffset++;
            }

            var test = new SnifferTest
            {
                Name = "New test " + nameOffset,
            };

            TestsRepo.Add(test);
            SelectedTest = test;

            try
            {
                await TestsRepoSave();
            }
            catch
            {
                TestsRepo.Remove(test.Id);
                SelectedTest = null;
                throw;
            }
        }

        /// <summary>
        /// The clone is taken before the dialog so that, when the save after a confirmed edit
        /// throws, Update with the clone puts the earlier values back once the error has been
        /// shown.
        /// </summary>
        public async void HandleEditTest()
        {
            var original = SelectedTest.Clone();
            TestEditWindow window = new TestEditWindow(this.GlobalRateEnabled);
            if (window.ShowDialog(SelectedTest) == true)
            {
                try
                {
                    TestsRepo.Update(SelectedTest);
                    await TestsRepoSave();
                }
                catch (Exception e)
                {
                    MessageBox.Show(e.Message,
                        "Failed to save", MessageBoxButton.OK,
                        MessageBoxImage.Error);
                    TestsRepo.Update(original);
                }
            }
        }

        /// <summary>
        /// Removes first and saves after. A failed save shows the error, then adds and selects the
        /// same test again. Setting SelectedTest to null here picks the first remaining test
        /// through that setter.
        /// </summary>
        public async void HandleDeleteTest()
        {
            var deleted = SelectedTest;
            TestsRepo.Remove(deleted.Id);
            SelectedTest = null;
            try
            {
                await TestsRepoSave();
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message,
                    "Failed to save", MessageBoxButton.OK,
                    MessageBoxImage.Error);
                TestsRepo.Add(deleted);
                SelectedTest = deleted;
            }
        }

        /// <summary>
        /// The XML goes on the clipboard before the delete, so it stays there even if the delete's
        /// save fails and the test is restored.
        /// </summary>
        public void HandleCutTest()
        {
            Clipboard.Clear();
            Clipboard.SetText(SelectedTest.ToXml());

            HandleDeleteTest();
        }

        public void HandleCopyTest()
        {
            Clipboard.Clear();
            Clipboard.SetText(SelectedTest.ToXml());
        }

        /// <summary>
        /// The clipboard text is parsed with FromXml, and the pasted test is added without being
        /// selected and then saved.
        /// </summary>
        public async void HandlePasteTest()
        {
            var test = SnifferTest.FromXml(Clipboard.GetText());
            // The name comes from the selected test, or the pasted one when none is selected: selecting "Probe " gives
            // "Probe Copy 1", or the next free number.
            var namePrefix = (SelectedTest ?? test).Name.TrimEnd() + " Copy ";
            int nameOffset = 1;
            while (TestsRepo.Any((x) => x.Value.Name.Equals($"{namePrefix}{nameOffset}", StringComparison.InvariantCultureIgnoreCase)))
            {
                nameOffset++;
            }

            test.Name = $"{namePrefix}{nameOffset}";
            TestsRepo.Add(test);
            await TestsRepoSave();
        }

        /// <summary>
        /// The repo is captured before Task.Run, so the background save writes the repo that was
        /// current at the call even if TestsRepo changes meanwhile. Awaiting the save lets callers
        /// undo their change when Save throws.
        /// </summary>
        private async System.Threading.Tasks.Task TestsRepoSave()
        {
            var testsRepo = TestsRepo;
            await System.Threading.Tasks.Task.Run(() => { testsRepo.Save(); });
        }

        private void NotifyOfChange([CallerMemberName] string propertyName = "")
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}

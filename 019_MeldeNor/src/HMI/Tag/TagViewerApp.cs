/*
 * Opens a TagViewer window for a tag list inside a WPF Application, first creating a TagViewerApp
 * with FluentWPF control styles if no Application exists yet.
 */
using System;
using System.Windows;
using System.Windows.Forms.Integration;
using SourceChord.FluentWPF;

namespace MeldeNor.HMI.Tag {
   public class TagViewerApp : Application {
      public static TagViewerApp Instance { get; set; }

      public static TagViewer Show(
         AlveZa.Components.Tags.TagList list, params string[] requiredTags) {
         
         if (Application.Current == null) {
            // With explicit shutdown, closing the viewer does not end the application, so later
            // calls can open another window in it.
            Instance = new TagViewerApp { ShutdownMode = ShutdownMode.OnExplicitShutdown };
            Instance.Resources.MergedDictionaries.Add(new ResourceDictionary {
               Source = new Uri("pack://application:,,,/FluentWPF;component/Styles/Controls.xaml")
            });
         }
         // If an Application of another type already exists, Instance is null and Show returns
         // null without opening a window.
         Instance = Application.Current as TagViewerApp;

         if (Instance != null) {
            ResourceDictionaryEx.GlobalTheme = ElementTheme.Light;
            Instance.MainWindow = new TagViewer(list, requiredTags);
            // Enables keyboard input for the WPF window when it is shown modelessly alongside
            // WinForms; each call replaces MainWindow with a new viewer.
            ElementHost.EnableModelessKeyboardInterop(Instance.MainWindow);
            Instance.MainWindow.Show();
            return Instance.MainWindow as TagViewer;
         }

         return null;
      }
   }
}

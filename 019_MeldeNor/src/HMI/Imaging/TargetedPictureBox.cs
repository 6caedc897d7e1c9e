/*
 * Plays a multi-frame image in a WinForms PictureBox on its own timer, showing only the frame
 * range of the target whose Value equals tagValue. Setting Image stops the running timer, reads a
 * frame delay from the image if none was given, and starts a new timer. Each tick looks up the
 * matching target and then steps, holds or loops the current frame. When no target matches, the
 * frame stays where it is.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace MeldeNor.HMI.Imaging {
    [System.Serializable]
    public class TargetedPictureBox : PictureBox {
        /// <summary>
        /// Searched in insertion order, so when several targets share a Value the first one added
        /// wins.
        /// </summary>
        public List<ImageTarget> targets;
        private string tag;
        public string tagValue;

        public TargetedPictureBox(int delay = 0, Image image = null) {
            targets = new List<ImageTarget>();
            this.delay = delay;

            // Without an image no timer is created, so OnFrameChanged is never driven until Image
            // is assigned.
            if (image is null) {
                return;
            }

            Image = image;
        }

        public void AddTargets(params ImageTarget[] targetArray) {
            targets.AddRange(targetArray);
        }

        public void SetTag(string value) {
            tag = value;
        }
        
        private ImageTarget currentTarget;
        
        private ImageTarget SelectTarget() {
            return targets.Find(t => t.Value != null && t.Value.ToString() == tagValue);
        }

        private Image gif;
        private FrameDimension frameDimensions;
        private System.Windows.Forms.Timer timer;
        private int delay;
        private int currentFrame;

        private void QueueAnimator() {
            frameDimensions = new FrameDimension(Image.FrameDimensionsList[0]);
            // The WinForms Timer rejects an interval below 1 ms, so a delay of 0 is raised to 1.
            timer = new System.Windows.Forms.Timer { Interval = System.Math.Max(delay, 1) };
            timer.Tick += (a, b) => OnFrameChanged();
            timer.Start();
        }

        public new Image Image {
            get => base.Image;
            set {
                timer?.Stop();
                gif = value;
                base.Image = gif;
                if (value is null) {
                    return;
                }
                Enabled = false;
                // Only the first two bytes of this property item are used, as a little-endian
                // count multiplied by 10; for example, bytes 5 and 0 give a 50 ms interval.
                // Because delay is then non-zero, later images reuse it.
                if (delay == 0) {
                    PropertyItem prop = base.Image.GetPropertyItem(0x5100);
                    delay = ((prop.Value[0] + prop.Value[1] * 256) * 10);
                }
                QueueAnimator();
            }
        }

        public void OnFrameChanged() {
            currentTarget = SelectTarget();

            if (currentTarget is null) {
                return;
            }
            
            // Example with target 2..5: frame 5 goes back to 2 when Loop is set and otherwise
            // stays at 5, while frame 3 moves to 4. currentFrame is not reset when the matching
            // target changes, so a frame below the new StartFrame counts up from where it is.
            if (currentFrame >= currentTarget.EndFrame) {
                if (currentTarget.Loop) {
                    currentFrame = currentTarget.StartFrame;
                }
            } else {
                currentFrame++;
            }
            // Reassigning base.Image after changing the active frame makes the box repaint with
            // that frame.
            gif.SelectActiveFrame(frameDimensions, currentFrame);
            base.Image = gif;
        }
    }
}

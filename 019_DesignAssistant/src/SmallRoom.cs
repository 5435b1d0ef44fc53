/*
 * Checks a room's wall-region area against the small-room rule, using the pendent coverage and
 * spacing inputs. When the rule applies it shows a dialog whose answer becomes Apply. All of this
 * runs inside the constructor, so creating the object opens the dialog.
 */
using StandardUtils;

namespace Design_Assistant
{
    public class SmallRoom
    {
        public bool IsApplicable { get; private set; }
        public bool Apply { get; set; }

        public SmallRoom(WallsAndSoffits wallsAndSoffits)
        {
            Init(wallsAndSoffits);
        }

        private void Init(WallsAndSoffits wallsAndSoffits)
        {
            var arealen = wallsAndSoffits.RoomWalls.Region.Area;

            var smallRoomBool = new SmallRoomRule(arealen, InputData.PendentCoverage, InputData.PendentSpacing);

            if (smallRoomBool.IsApplicable == false)
            {
                return;
            }

            if (smallRoomBool.IsApplicable == true)
            {
                IsApplicable = true;
                var form = new InformationForm("Small Room", smallRoomBool.Result, Design_Assistant.Properties.Resources.Small_Room);
                form.ShowDialog();
                // A dialog closed without a choice leaves Apply false.
                if (form.Apply.HasValue == true)
                {
                    Apply = form.Apply.Value;
                }
                else
                {
                    Apply = false;
                }
            }
            else
            {
                Apply = false;
            }
        }
    }
}

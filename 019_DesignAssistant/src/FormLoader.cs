using System;


namespace Design_Assistant
{
    internal static class FormLoader
    {
        private static CommandName _activeCommand = CommandName.None;
        private static bool _showForm = true;

        // When setting a new active command introduced,
        // The setter switches the form to visible.
        // If the active command is the same as the previous one,
        // The setter sets the form visibility to false.
        public static CommandName ActiveCommand
        {
            private get => _activeCommand;
            set
            {
                if (value != _activeCommand)
                {
                    _activeCommand = value;
                    _showForm = true;
                }
                else
                    _showForm = false;
            }
        }

        // The setter sets the ShowForm variable's value and loads the active command form when it is true.
        public static bool ShowForm
        {
            get => _showForm;
            set
            {
                _showForm = value;
                if (value)
                    LoadActiveCommandForm();
            }
        }

        public static bool LoadActiveCommandForm()
        {
            try
            {
                // If this construction throws, the form is forced open so the user can supply the
                // missing settings.
                new PotentialCoverageArea.PCA(InputData.Unit, InputData.SprinklerType, InputData.SprinklerOrientation, InputData.PendentSpacing, InputData.SidewallSpacing, InputData.PendentCoverage, InputData.SidewallCoverage);
            }
            catch (Exception)
            {
                _showForm = true;
            }
            // Returning true skips the form and lets the command go on with the current settings.
            if (!_showForm)
                return true;

            IResultForm form = null;

            switch (_activeCommand)
            {
                case CommandName.NSL:
                    form = new SprinklerLayoutForm("Insert Sprinkler");
                    break;

                case CommandName.NCP:
                    form = new CeilingPocketForm("Click in Room");
                    break;

                case CommandName.CheckNSL:
                    form = new CheckNSLForm("Select Sprinkler");
                    break;

                case CommandName.NPC:
                    form = new CreatePCAForm();
                    break;

                case CommandName.NSHR:
                    form = new ShadowRuleForm("Select Sprinkler");
                    break;

                case CommandName.NSIT:
                    form = new SprinklerInTileForm();
                    break;
            }

            // With None as the active command no form is created, so this call needs a command to
            // have been set first.
            form.ShowDialog();
            return form.OK;
        }
    }
}
